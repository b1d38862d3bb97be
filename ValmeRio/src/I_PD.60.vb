' Event handlers on the I_PD form for choosing an account and a project while editing rows held in
' a TempLggBusta table whose name ends with NomePc. In the account combo, F8 builds one of eight
' filtered account queries and fills the list through CaricaCB2. The query depends on the FC
' checkbox and the option buttons. Picking or confirming an account writes its id into the row
' named by BP24_Riga, refreshes the lines and moves focus. The project combo stores PD_ProgR and
' routes focus by its value; on leave it fills in defaults, stamps project and sites onto the temp
' rows and reloads the account list. The handlers share state through fields such as PD_Conto,
' PD_ProgR, BP24_Riga, sql and cn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports System.Data.SqlClient
Imports System.Windows.Forms
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Delete (KeyValue 46) clears the chosen account, F8 (119) reloads the list filtered by the
	''' typed text, and F9 (120) calls BP24CaricaDcBitem. The F9 test is a separate If, not part of
	''' the earlier chain.
	''' </summary>
	Private Sub BP24DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BP24DCBItem.KeyUp
		If e.KeyValue = 46 Then
			PD_Conto = 0
			BP24DCBItem.Text = ""
		ElseIf e.KeyValue = 119 Then 
			' With FC unchecked only accounts with IdMastro = 4 are offered. In the Else branch,
			' with FC checked, the range widens to IdMastro 2 to 4 but drops accounts found in
			' tipoanagrafica and those whose IdGruppi starts with C.IV.
			If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				' Option12 and the final Else build identical text: accounts of project 10000001,
				' plus those of PD_ProgR when it is set. Option10 and Option11 instead match
				' exactly one project, PD_ProgR, or 10000001 when PD_ProgR is unset.
				If BP24Option12.Checked Then
					sql = "SELECT  "
					sql = sql & vbCrLf & " Idconto, " 
					sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
					sql = sql & vbCrLf & " From conti " 
					sql = sql & vbCrLf & " where (" 
					sql = sql & vbCrLf & " (idprogetto = 10000001) "
					If IsNt(PD_ProgR) = False Then 
						sql = sql & vbCrLf & "or "
						sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "  
					End If 
					sql = sql & vbCrLf & " )" 
					sql = sql & vbCrLf & " and IdMastro = 4"
                    ' Apostrophes in the typed text are doubled, so O'Neil becomes O''Neil inside
                    ' the literal. The % on both sides makes this a substring match on either name
                    ' column.
                    sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                    sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
					sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' +  ContoReport" 
				Else 
					' Option10 puts ContoReport first both in the NomeC display text and in the
					' ORDER BY; Option11 puts NomeConto first.
					If BP24Option10.Checked Then
						sql = "SELECT  "
						sql = sql & vbCrLf & " Idconto, " 
						sql = sql & vbCrLf & " ContoReport+ ' ' + NomeConto  AS NomeC "
						sql = sql & vbCrLf & " From conti " 
						sql = sql & vbCrLf & " where (" 
						sql = sql & vbCrLf & " idprogetto =  "
						If IsNt(PD_ProgR) Then 
							sql = sql & vbCrLf & "10000001"
						Else 
							' The id is appended with no line break, giving "idprogetto =  "
							' followed directly by the number, e.g. "idprogetto =  10000057".
							sql = sql & PD_ProgR
						End If 
						sql = sql & vbCrLf & " )" 
						sql = sql & vbCrLf & " and IdMastro = 4"
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
						sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' +  NomeConto" 
					Else 
						If BP24Option11.Checked Then
							sql = "SELECT  "
							sql = sql & vbCrLf & " Idconto, " 
							sql = sql & vbCrLf & " NomeConto+ ' ' + ContoReport  AS NomeC "
							sql = sql & vbCrLf & " From conti " 
							sql = sql & vbCrLf & " where (" 
							sql = sql & vbCrLf & " idprogetto =  "
							If IsNt(PD_ProgR) Then 
								sql = sql & vbCrLf & "10000001"
							Else 
								sql = sql & PD_ProgR
							End If 
							sql = sql & vbCrLf & " )" 
							sql = sql & vbCrLf & " and IdMastro = 4"
                            sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                            sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
							sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' +  ContoReport" 
						Else 
							sql = "SELECT  "
							sql = sql & vbCrLf & " Idconto, " 
							sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
							sql = sql & vbCrLf & " From conti " 
							sql = sql & vbCrLf & " where (" 
							sql = sql & vbCrLf & " (idprogetto = 10000001) "
							If IsNt(PD_ProgR) = False Then 
								sql = sql & vbCrLf & "or "
								sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "  
							End If 
							sql = sql & vbCrLf & " )" 
							sql = sql & vbCrLf & " and IdMastro = 4"
                            sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                            sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
							sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' +  ContoReport" 
						End If 
					End If 
				End If 
			Else 
				' FC checked: same four option cases as above, with the wider IdMastro range and
				' the two exclusions in place of IdMastro = 4.
				If BP24Option12.Checked Then
					sql = "SELECT  "
					sql = sql & vbCrLf & " Idconto, " 
					sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
					sql = sql & vbCrLf & " From conti " 
					sql = sql & vbCrLf & " where (" 
					sql = sql & vbCrLf & " (idprogetto = 10000001) "
					If IsNt(PD_ProgR) = False Then 
						sql = sql & vbCrLf & "or "
						sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "  
					End If 
					sql = sql & vbCrLf & " )" 
					' The correlated NOT EXISTS removes any account that has at least one row in
					' tipoanagrafica.
					sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
					sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
					sql = sql & vbCrLf & " AND idMastro between 2 and 4" 
					
                    sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                    sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
					sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' +  ContoReport" 
				Else 
					If BP24Option10.Checked Then
						sql = "SELECT  "
						sql = sql & vbCrLf & " Idconto, " 
						sql = sql & vbCrLf & " ContoReport+ ' ' + NomeConto  AS NomeC "
						sql = sql & vbCrLf & " From conti " 
						sql = sql & vbCrLf & " where (" 
						sql = sql & vbCrLf & " idprogetto =  "
						If IsNt(PD_ProgR) Then 
							sql = sql & vbCrLf & "10000001"
						Else 
							sql = sql & PD_ProgR
						End If 
						sql = sql & vbCrLf & " )" 
						sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
						sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
						sql = sql & vbCrLf & " AND idMastro between 2 and 4" 
						
                        sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                        sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
						sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' +  NomeConto" 
					Else 
						If BP24Option11.Checked Then
							sql = "SELECT  "
							sql = sql & vbCrLf & " Idconto, " 
							sql = sql & vbCrLf & " NomeConto+ ' ' + ContoReport  AS NomeC "
							sql = sql & vbCrLf & " From conti " 
							sql = sql & vbCrLf & " where (" 
							sql = sql & vbCrLf & " idprogetto =  "
							If IsNt(PD_ProgR) Then 
								sql = sql & vbCrLf & "10000001"
							Else 
								sql = sql & PD_ProgR
							End If 
							sql = sql & vbCrLf & " )" 
							sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
							sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
							sql = sql & vbCrLf & " AND idMastro between 2 and 4" 
							
                            sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                            sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
							sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' +  ContoReport" 
						Else 
							sql = "SELECT  "
							sql = sql & vbCrLf & " Idconto, " 
							sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
							sql = sql & vbCrLf & " From conti " 
							sql = sql & vbCrLf & " where (" 
							sql = sql & vbCrLf & " (idprogetto = 10000001) "
							If IsNt(PD_ProgR) = False Then 
								sql = sql & vbCrLf & "or "
								sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "  
							End If 
							sql = sql & vbCrLf & " )" 
							sql = sql & vbCrLf & " and NOT EXISTS(SELECT IdConto FROM tipoanagrafica where idconto = conti.idConto)"
							sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
							sql = sql & vbCrLf & " AND idMastro between 2 and 4" 
							
                            sql = sql & vbCrLf & " AND (NomeConto like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%'"
                            sql = sql & vbCrLf & "       OR ContoReport like '%" & Replace(BP24DCBItem.Text, "'", "''") & "%')"
							sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' +  ContoReport" 
						End If 
					End If 
				End If 
			End If 
			' Whichever branch ran, sql now holds the full query. The list shows NomeC and carries
			' Idconto as each item's value.
			CaricaCB2(BP24DCBItem, sql, "NomeC", "Idconto")
			' Stays in effect until the Sub exits, so a failing lookup below is skipped and the
			' box keeps whatever text it had.
			On Error Resume Next
			' Puts the name of the account held in PD_Conto back in the box after the refill.
			BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
		End If 
		If e.KeyValue = 120 Then
			BP24CaricaDcBitem()
		End If 
	End Sub
	
	''' <summary>
	''' Commits an account picked from the list. When a row is in edit (BP24_Riga set), the id is
	''' written to that temp row. With FC unchecked that write ends the edit; with FC checked and no
	''' contact needed, control falls through to the name and balance reload below. With no row in
	''' edit, the balance is loaded and focus advances.
	''' </summary>
	Private Sub BP24DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24DCBItem.SelectionChangeCommitted
		If BP24DCBItem.SelectedValue Is Nothing Then Exit Sub
		PD_Conto = BP24DCBItem.SelectedValue
		BP24DCBItem.Text = BP24DCBItem.GetItemText(BP24DCBItem.SelectedItem)
		If IsNt(PD_Conto) = False Then 
			If IsNt(BP24_Riga) = False Then 
                ' With FC checked, an account for which F_UsaContatto is True is not written here;
                ' focus goes to the creditor combo and the handler stops.
                If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If F_UsaContatto(PD_Conto) = True Then
                        BP24_DcCreditore.Focus()
                        Exit Sub
                    Else
                        sql = "UPDATE TempLggBusta" & NomePc & " "
                        sql = sql & vbCrLf & " SET IdConto = " & PD_Conto
                        sql = sql & vbCrLf & " Where IdTransazione =" & BP24_Riga
                        ' Updates only the row whose IdTransazione equals BP24_Riga.
                        ' BP24BAggiornaBLines runs afterwards so the refreshed lines include the
                        ' new account.
                        cn.Execute(sql)

                        BP24BAggiornaBLines()

                        If F_UsaContatto(PD_Conto) = True Then
                            BP24_DcCreditore.Focus()
                            Exit Sub
                        End If
                    End If
                Else
                    ' With FC unchecked the write finishes the row. After refresh and resize,
                    ' PD_Conto and BP24_Riga are both set to 0, so the next pick does not
                    ' overwrite the same row.
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & PD_Conto
                    sql = sql & vbCrLf & " Where IdTransazione =" & BP24_Riga
                    cn.Execute(sql)
                    BP24BAggiornaBLines()
                    BP24Ridimensiona()

                    PD_Conto = 0
                    BP24_Riga = 0
                    BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                    Exit Sub
                End If
            End If
			' Reached with no row in edit, or with FC checked after the write above. Shows the
			' account name and then loads its balance.
			BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
			If IsNt(PD_Conto) = False Then
				BP24CaricaSaldo()
				' Parsed as (CheckState = Checked) = False, so this branch runs when FC is
				' unchecked and focus goes to BP24Button2.
				If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked = False Then 
					BP24Button2.Focus()
				Else 
					If F_UsaContatto(PD_Conto) = True Then
						BP24_DcCreditore.Focus()
						Exit Sub
					Else 
						BP24Descrizione.Focus()
					End If 
				End If 
			End If 
			
		End If 
	End Sub
	
	''' <summary>
	''' Both date fields must hold valid dates before an account can be chosen. Otherwise focus goes
	''' back to the first invalid one: BP24Data is checked before BP24DataBusta.
	''' </summary>
	Private Sub BP24DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24DCBItem.Enter
		
        ' Errors from the lookup below are ignored, leaving the text unchanged.
        On Error Resume Next

        If IsDate(BP24Data.Text) = False Then
            BP24Data.Focus()
            Exit Sub
        End If

        If IsDate(BP24DataBusta.Text) = False Then
            BP24DataBusta.Focus()
            Exit Sub
        End If

        If IsNt(PD_Conto) = False Then
            BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' +  contoreport", "idconto", PD_Conto)
        Else
            ' Placeholder shown while no account is chosen.
            BP24DCBItem.Text = "Seleziona"
        End If
        With BP24DCBItem
            ' Selecting the whole text lets the first keystroke replace the name or the
            ' placeholder.
            .Select(0, Len(.Text))
        End With

    End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) confirms the account already held in PD_Conto. It applies the same
	''' row-writing rules as a list selection, but does not reload the name or the balance.
	''' </summary>
	Private Sub BP24DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BP24DCBItem.KeyPress
		If VB.Asc(e.KeyChar) = 13 Or VB.Asc(e.KeyChar) = 9 Then
			' Marks the key as handled so the combo does not process the character itself.
			e.Handled = True
            If IsNt(BP24_Riga) = False Then
                If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If F_UsaContatto(PD_Conto) = True Then
                        BP24_DcCreditore.Focus()
                        Exit Sub
                    Else
                        sql = "UPDATE TempLggBusta" & NomePc & " "
                        sql = sql & vbCrLf & " SET IdConto = " & PD_Conto
                        sql = sql & vbCrLf & " Where IdTransazione =" & BP24_Riga
                        cn.Execute(sql)

                        BP24BAggiornaBLines()

                        If F_UsaContatto(PD_Conto) = True Then
                            BP24_DcCreditore.Focus()
                            Exit Sub
                        End If
                    End If
                Else
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & PD_Conto
                    sql = sql & vbCrLf & " Where IdTransazione =" & BP24_Riga
                    cn.Execute(sql)

                    BP24BAggiornaBLines()

                    BP24Ridimensiona()

                    PD_Conto = 0
                    BP24_Riga = 0

                    BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                    Exit Sub
                End If
            End If

            ' Same comparison as in the selection handler: true when FC is unchecked.
            If BP24CheckFC.CheckState = System.Windows.Forms.CheckState.Checked = False Then
                BP24Button2.Focus()
            Else
                If F_UsaContatto(PD_Conto) = True Then
                    BP24_DcCreditore.Focus()
                    Exit Sub
                Else
                    BP24Descrizione.Focus()
                End If
            End If

        End If
	End Sub
	
	
	''' <summary>
	''' Stores the chosen project. Only ids above 10000001 are checked against BP24DataBusta, then
	''' focus goes to BP24Field when UsaSedeAmm is True, or to the currency combo. Any other value,
	''' including exactly 10000001, sends focus to the site combo.
	''' </summary>
	Private Sub BP24DcProgetto_SelectionChangemitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BP24DcProgetto.SelectionChangeCommitted
		If BP24DcProgetto.SelectedValue Is Nothing Then Exit Sub
		PD_ProgR = BP24DcProgetto.SelectedValue
		BP24DcProgetto.Text = BP24DcProgetto.GetItemText(BP24DcProgetto.SelectedItem)
		
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            ' CDate parses the BP24DataBusta text. The warning only informs; focus still moves on
            ' below.
            If DataValiditaProgetto(CDate(BP24DataBusta.Text), PD_ProgR) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            
            If UsaSedeAmm() = True Then
                BP24Field.Focus()
            Else
                BP24DcValuta.Focus()
            End If
        Else
            BP24ComboSede.Focus()
        End If
	End Sub

    ''' <summary>
    ''' Enter or Tab repeats the selection handler's focus routing without the date check. Nothing
    ''' happens while PD_ProgR is unset.
    ''' </summary>
    Private Sub BP24DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BP24DcProgetto.KeyPress
        If VB.Asc(e.KeyChar) = 13 Or VB.Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If IsNt(PD_ProgR) = True Then
                Exit Sub
            End If

            If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
                If UsaSedeAmm() = True Then
                    BP24Field.Focus()
                Else
                    BP24DcValuta.Focus()
                End If
            Else
                BP24ComboSede.Focus()
            End If
        End If
    End Sub
	
	Private Sub BP24DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24DcProgetto.Leave
		' Every failing step is skipped and the next still runs, so a failed name lookup does not
		' stop the temp table updates.
		On Error Resume Next
		
		' Unset currency defaults to 1001 and unset PD_SedeCom to Id_SedeGlobale before any lookup
		' uses them.
		If IsNt(PD_Val) Then 
			PD_Val = 1001
		End If 
		If IsNt(PD_SedeCom) Then
			PD_SedeCom = Id_SedeGlobale
		End If 
		' For projects above 10000001, PD_SedeCom is replaced by Sede_progetto's result.
		' PD_SedeAmm is defaulted only inside this branch, so for other projects it keeps its
		' previous value.
		If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then 
            Cursor = System.Windows.Forms.Cursors.Default
			PD_SedeCom = Sede_progetto(PD_ProgR)
			If IsNt(PD_SedeAmm) Then 
				PD_SedeAmm = Id_SedeGlobale
			End If 
            Cursor = System.Windows.Forms.Cursors.Default
		End If 
		
		BP24DcValuta.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
		
		BP24Field.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		BP24ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
		
		BP24DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
		
		' These UPDATEs have no WHERE clause, so every row of the temp table receives the same
		' project and both sites.
		cn.Execute("update TempLggBusta" & NomePc & " set IdProgettoRendiconto = " & PD_ProgR)
		cn.Execute("update TempLggBusta" & NomePc & " set idsedeCompetenza = " & PD_SedeCom)
		cn.Execute("update TempLggBusta" & NomePc & " set idsedeAmm = " & PD_SedeAmm)
		
		' The account list is reloaded only after PD_ProgR and the temp rows are set, and then the
		' box shows the current account's name.
		BP24CaricaDcBitem()
		
		BP24DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
		
		' A False result from F_BP24CheckProgetto is reported through S_MancaProgettoBL as the
		' last step of leaving the combo.
		If F_BP24CheckProgetto() = False Then 
			S_MancaProgettoBL()
		End If 

	End Sub
	
End Class
