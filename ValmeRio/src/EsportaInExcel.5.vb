' Supports the filter form used before an Excel export. It moves focus through the number, site
' and button fields when Enter is pressed, and keeps the chosen site ids in shared variables. The
' two site lists are filled from the elencosedi table. When a project is set, the competence-site
' list is narrowed to that project's site. Radio-button handlers keep each group exclusive and
' reload dependent lists through CaricaBItem or CaricaPConti. Closing the form resets the shared
' filter values, and TraduciFormEsportaInExcel sets the captions for the client language.
Imports VB = Microsoft.VisualBasic
Partial Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to these controls. Command2 is the
    ''' focus target once the administrative site has been chosen.
    ''' </summary>
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label

	Private i as Integer

	''' <summary>
	''' Bound to Me.FormClosed through Handles, whatever the method name says. On Error Resume Next
	''' lets every reset and Back_Form run even if one step raises. Zeroing the shared account,
	''' site, currency and group ids stops the next form that reads them from inheriting this form's
	''' filters.
	''' </summary>
	Private Sub MovimentiFiltri_Pd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        C_Conto = 0
        C_SedeCompetenza = 0
        C_SedeAmm = 0
        C_Valuta = 0
        Id_gruppoMastro = 0
        Call Back_Form()
	End Sub

	''' <summary>
	''' Selects the whole text on entry so typing replaces the old value. With empty text the length
	''' is 0 and nothing is selected.
	''' </summary>
	Private Sub N_Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles N_Inizio.Enter
		With N_Inizio
			.Select(0, VB.Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Enter (code 13) moves to N_Fine only when IsNt(N_Inizio) returns False; otherwise focus
	''' stays here.
	''' </summary>
	Private Sub N_Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles N_Inizio.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then
			If Not IsNt(N_Inizio) Then N_Fine.Focus()
		End If

		' The character is written back unchanged. A code of 0 marks the key as handled so the
		' control does not process it.
		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Same select-all-on-entry behaviour as N_Inizio.
	''' </summary>
	Private Sub N_fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles N_Fine.Enter
		With N_Fine
			.Select(0, VB.Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Second step of the Enter chain: N_Fine passes focus to DataInizio when IsNt(N_Fine) returns
	''' False.
	''' </summary>
	Private Sub N_fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles N_Fine.KeyPress
		Dim KeyAscii As Short = VB.Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then
			If Not IsNt(N_Fine) Then DataInizio.Focus()
		End If

		eventArgs.KeyChar = VB.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Raised only for a selection the user commits. The Nothing check skips the case where no item
	''' is selected. CDbl converts the bound idsede value, and a non-numeric value would raise here.
	''' The display text is set from the item, then replaced by the città looked up through
	''' CaricaValore for the stored id, before focus moves on to DCSedeAmm.
	''' </summary>
	Private Sub DCSedeComp_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSedeComp.SelectionChangeCommitted
        If DCSedeComp.SelectedValue Is Nothing Then Exit Sub

        C_SedeCompetenza = CDbl(DCSedeComp.SelectedValue)
        DCSedeComp.Text = DCSedeComp.GetItemText(DCSedeComp.SelectedItem)

        If Not IsNt(C_SedeCompetenza) Then
            DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", VariabiliComuni.C_SedeCompetenza)
            DCSedeAmm.Focus()
        End If
	End Sub

	''' <summary>
	''' Rebuilds the competence-site list each time the box is entered. Before that it shows the
	''' city for the current C_SedeCompetenza, with the id forced to 0 when IsNt reports it.
	''' </summary>
	Private Sub DCSedeComp_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeComp.Enter
        If IsNt(C_SedeCompetenza) = True Then C_SedeCompetenza = 0
        DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)


        ' The query text is built in the shared sql variable. It lists idsede and città, ordered
        ' by city.
        sql = "SELECT  "
        sql &= vbCrLf & " Idsede, "
        sql &= vbCrLf & " città "
        sql &= vbCrLf & " From elencosedi "
        ' With a project set, the list is limited to the site returned by Sede_progetto. For
        ' example, if Sede_progetto(C_Progetto) returns 3, the clause becomes "where idsede = 3".
        ' The id is joined straight into the SQL text.
        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " where idsede = " & Sede_progetto(C_Progetto)

        End If
        sql &= vbCrLf & " ORDER BY città"
        ' CaricaCB receives the combo, the query and the column names città and idsede.
        ' SelectedValue is later read as the idsede value.
        CaricaCB(DCSedeComp, sql, "città", "idsede")

		' Selection is applied after the reload so the shown city is highlighted.
		With DCSedeComp
			.Select(0, VB.Len(.Text))
		End With
	End Sub
    ''' <summary>
    ''' Enter confirms the current site only when IsNt(C_SedeCompetenza) returns False. It then
    ''' refreshes the city text and moves to DCSedeAmm, matching the commit handler.
    ''' </summary>
    Private Sub DCSedeComp_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeComp.KeyPress
        If VB.Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_SedeCompetenza) Then
                DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", VariabiliComuni.C_SedeCompetenza)
                DCSedeAmm.Focus()
            End If
        End If
    End Sub
	''' <summary>
	''' Mirrors the competence-site commit but stores C_SedeAmm. It moves focus to Command2, which
	''' ends the Enter chain.
	''' </summary>
	Private Sub DCSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSedeAmm.SelectionChangeCommitted
        If DCSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = CDbl(DCSedeAmm.SelectedValue)
        DCSedeAmm.Text = DCSedeAmm.GetItemText(DCSedeAmm.SelectedItem)

        If Not IsNt(C_SedeAmm) Then
            DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
            Command2.Focus()
        End If

	End Sub

	''' <summary>
	''' Unlike DCSedeComp_Enter, this handler does not rebuild the list. It only normalises
	''' C_SedeAmm and shows the matching city, so the items are whatever was last loaded into the
	''' box.
	''' </summary>
	Private Sub DCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeAmm.Enter
		If IsNt(C_SedeAmm) = True Then C_SedeAmm = 0
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
		
		With DCSedeAmm
			.Select(0, VB.Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Unlike DCSedeComp_KeyPress, Enter here always refreshes the text and moves to Command2, even
	''' when C_SedeAmm is 0.
	''' </summary>
	Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
		If VB.Asc(e.KeyChar) = 13 Then
			DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
			Command2.Focus()
		End If
	End Sub

	''' <summary>
	''' Option10, Option11 and Option12 form one exclusive group. Clearing the others raises their
	''' CheckedChanged, but those handlers act only when Checked is True, so nothing reloads twice.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		If eventSender.Checked Then
			
			Option11.Checked = False			
            Option12.Checked = False
            ' When IsNt(C_Progetto) is True, C_Progetto is set to 10000001 only for the
            ' CaricaBItem call and then put back to 0. Later code therefore still sees no project
            ' chosen. With a project already set, CaricaBItem runs with it unchanged.
            If IsNt(C_Progetto) Then
                C_Progetto = 10000001
                CaricaBItem()
                C_Progetto = 0
            Else
                CaricaBItem()
            End If
		End If
	End Sub

	''' <summary>
	''' Same pattern as Option10, with Option10 and Option12 cleared.
	''' </summary>
	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
            Option12.Checked = False
            If IsNt(C_Progetto) Then
                C_Progetto = 10000001
                CaricaBItem()
                C_Progetto = 0
            Else
                CaricaBItem()
            End If

		End If
	End Sub

	''' <summary>
	''' Same pattern as Option10. Setting Option12.Checked to True again leaves its value unchanged.
	''' </summary>
	Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
            Option11.Checked = False
            Option12.Checked = True
            If IsNt(C_Progetto) Then
                C_Progetto = 10000001
                CaricaBItem()
                C_Progetto = 0
            Else
                CaricaBItem()
            End If
		End If
	End Sub

	''' <summary>
	''' Option13 and Option14 form a second exclusive pair, and checking either reloads the
	''' chart-of-accounts list through CaricaPConti.
	''' </summary>
	Private Sub Option13_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option13.CheckedChanged
		If eventSender.Checked Then
			Option14.Checked = False			
			CaricaPConti
		End If
	End Sub

	''' <summary>
	''' Counterpart of Option13: clears Option13 and reloads through CaricaPConti.
	''' </summary>
	Private Sub Option14_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option14.CheckedChanged
		If eventSender.Checked Then

			Option13.Checked = False
            CaricaPConti
			
		End If
	End Sub

    ''' <summary>
    ''' Sets label and group-box captions from Id_LinguaClient. EN, ES, PO and FR have their own
    ''' text, and any other code falls to the Italian captions. On Error Resume Next skips any
    ''' assignment that raises, and the remaining captions are still set.
    ''' </summary>
    Private Sub TraduciFormEsportaInExcel()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Account"
                Label10.Text = "Competence"
                Label11.Text = "Admin"
                Label12.Text = "Entering Branch"
                Label14.Text = "Exclude Closures"
                Label15.Text = "Project"
                Label16.Text = "To"
                Label17.Text = "A---->Z"
                Label18.Text = "Show : Digit Account"
                Label19.Text = "Use Resume Date"
                Label20.Text = "Debitors/Creditors"
                Label21.Text = "Accounting records"
                Label22.Text = "B.Line"
                Label23.Text = "Checked"
                Label24.Text = "A---->Z"
                Label25.Text = "Digit B.Lines"
                Label26.Text = "Clear filters"
                Label27.Text = "Un-Checked"
                Label28.Text = "Budget Lines is present"
                Label29.Text = "Name is present"
                Label3.Text = "Currency"
                Label30.Text = "Project for Competence"
                Label31.Text = "Group Balances By Project"
                Label32.Text = "Balance <> 0"
                Label33.Text = "Kind Deb/Creditor"
                Label34.Text = "By Currency"
                Label35.Text = "By Branch"
                Label36.Text = "By Field"
                Label38.Text = "Debitors/Creditors"
                Label39.Text = "Budget Line"
                Label4.Text = "Period"
                Label40.Text = "By Report Currency"
                Label41.Text = "Don't show Balance Accounts"
                Label6.Text = "End"
                Label8.Text = "Nr. Begin"
                GroupBox1.Text = "Branches"
                GroupBox2.Text = "Accounts / Projects"
                GroupBox3.Text = "Dates"
                GroupBox4.Text = "Balances"
                    
            Case "ES"
                Label1.Text = "Cuenta"
                Label10.Text = "Competencia"
                Label11.Text = "Rama Adm"
                Label12.Text = "Rama Introducción"
                Label14.Text = "Excluir Cierres"
                Label15.Text = "Proyecto"
                Label16.Text = "A"
                Label17.Text = "A---->Z"
                Label18.Text = "Mostrar: Digit Cuentas"
                Label19.Text = "Uso Fecha Balance"
                Label20.Text = "Deb/Acreedores"
                Label21.Text = "Registros contables"
                Label22.Text = "Rubro"
                Label23.Text = "Comprobado"
                Label24.Text = "A---->Z"
                Label25.Text = "Digit B.Lines"
                Label26.Text = "Limpiar Filtros"
                Label27.Text = "Desenfrenado"
                Label28.Text = "Budget Lines está presente"
                Label29.Text = "El nombre está presente"
                Label3.Text = "Moneda"
                Label30.Text = "Proyecto de Competencia"
                Label31.Text = "Saldos  por proyecto"
                Label32.Text = "Saldos <> 0"
                Label33.Text = "Tipo Deb/Acreedores"
                Label34.Text = "Por Moneda"
                Label35.Text = "Por Rama"
                Label36.Text = "Oficina cargado"
                Label38.Text = "Deu/Acreedore"
                Label39.Text = "Budget Line"
                Label4.Text = "Período"
                Label40.Text = "Por Moneda del Informe"
                Label41.Text = "No mostrar cuentas"
                Label6.Text = "Fin"
                Label8.Text = "Nr.Comenzar"
                GroupBox1.Text = "Ramas"
                GroupBox2.Text = "Cuentas / Proyectos"
                GroupBox3.Text = "Fechas"
                GroupBox4.Text = "Saldos"

            Case "PO"
                Label1.Text = "Conta"
                Label10.Text = "Competência"
                Label11.Text = "Filial debitado"
                Label12.Text = "Filial de Inserção"
                Label14.Text = "Excluir Closures"
                Label15.Text = "Projeto"
                Label16.Text = "A"
                Label17.Text = "A---->Z"
                Label18.Text = "Ver: Digit Contas"
                Label19.Text = "Use Data Balanço"
                Label20.Text = "Cre/Devedores"
                Label21.Text = "Movimentos Accountants"
                Label22.Text = "B.Line"
                Label23.Text = "Verificado"
                Label24.Text = "A---->Z"
                Label25.Text = "Digit B.Lines"
                Label26.Text = "Limpar filtros"
                Label27.Text = "Não checado"
                Label28.Text = "Contém a Conta"
                Label29.Text = "O nome está presente"
                Label3.Text = "Moeda"
                Label30.Text = "Projeto de Competência"
                Label31.Text = "Grupe Balanços  por projeto"
                Label32.Text = "Saldo <> 0"
                Label33.Text = "Type Cre/Devedores"
                Label34.Text = "Por Moeda"
                Label35.Text = "Para Filial"
                Label36.Text = "Filial debitado"
                Label38.Text = "Cre/Devedores"
                Label39.Text = "Budget Line"
                Label4.Text = "Período"
                Label40.Text = "Por Moeda da Relatorio"
                Label41.Text = "Não mostre contas"
                Label6.Text = "Fim"
                Label8.Text = "Nr.Começo"
                GroupBox1.Text = "Locais"
                GroupBox2.Text = "Contas / Projetos"
                GroupBox3.Text = "Fecha"
                GroupBox4.Text = "Saldos"

            Case "FR"
                Label1.Text = "Compte"
                Label10.Text = "Compétence"
                Label11.Text = "Branche Adm"
                Label12.Text = "Insertion Branche"
                Label14.Text = "Exclure fermetures"
                Label15.Text = "Projet"
                Label16.Text = "Un"
                Label17.Text = "A---->Z"
                Label18.Text = "Afficher: Digit compte"
                Label19.Text = "Utiliser la date Bilan"
                Label20.Text = "Déb/Créanciers"
                Label21.Text = "Mouvements Comptables"
                Label22.Text = "B.Line"
                Label23.Text = "Vérifié"
                Label24.Text = "A---->Z"
                Label25.Text = "Digit B.Lines"
                Label26.Text = "Effacer les filtres"
                Label27.Text = "Non-coché"
                Label28.Text = "Lignes budgétaires est présent"
                Label29.Text = "Le nom est présent"
                Label3.Text = "Monnaie"
                Label30.Text = "Projet de compétence"
                Label31.Text = "Groupe Soldes  par projet"
                Label32.Text = "Solde <> 0"
                Label33.Text = "Type Déb/Créancier"
                Label34.Text = "Par monnaie"
                Label35.Text = "Pour Branche"
                Label36.Text = "Branche débité"
                Label38.Text = "Déb/Créanciers"
                Label39.Text = "Budget Line"
                Label4.Text = "Période"
                Label40.Text = "Par monnaie de Rapport"
                Label41.Text = "Ne pas afficher les comptes"
                Label6.Text = "Fin"
                Label8.Text = "Nr. Commencer"
                GroupBox1.Text = "Branches"
                GroupBox2.Text = "Conti / Projets"
                GroupBox3.Text = "Date"
                GroupBox4.Text = "Saldes"
               
            ' Every value not matched above, including an empty code, lands here.
            Case Else
                Label1.Text = "Conto"
                Label10.Text = "Competenza"
                Label11.Text = "Amministrativa"
                Label12.Text = "Inserimento"
                Label14.Text = "Escludi Scritture di Fine Es."
                Label15.Text = "Progetto"
                Label16.Text = "Al"
                Label17.Text = "A---->Z"
                Label18.Text = "Visualizza: Digit Conto"
                Label19.Text = "Usa Data Bilancio"
                Label20.Text = "Deb./Cred."
                Label21.Text = "Movimenti Contabili"
                Label22.Text = "B.Line"
                Label23.Text = "Spuntati"
                Label24.Text = "A---->Z"
                Label25.Text = "Digit B.Lines"
                Label26.Text = "Elimina Filtri"
                Label27.Text = "Non Spuntati"
                Label28.Text = "Contengono il Conto"
                Label29.Text = "Contengono il Nome"
                Label3.Text = "Valuta"
                Label30.Text = "Prog. Competenza"
                Label31.Text = "Raggruppa i Saldi Per Progetto"
                Label32.Text = "Saldo <> 0"
                Label33.Text = "Tipo contatto"
                Label34.Text = "Per Valuta"
                Label35.Text = "Per Sede"
                Label36.Text = "Sede Admin"
                Label38.Text = "Anagrafiche"
                Label39.Text = "Budget Line"
                Label4.Text = "Dal"
                Label40.Text = "Per Valuta Rend"
                Label41.Text = "Non Visualizzare PdC"
                Label6.Text = "Nr. Fine"
                Label8.Text = "Nr. Inizio"
                GroupBox1.Text = "Sedi"
                GroupBox2.Text = "Conti / Progetti"
                GroupBox3.Text = "Date"
                ' GroupBox4 is assigned twice in this branch, and the later value "Saldi" is the
                ' one shown.
                GroupBox4.Text = "Date"
                GroupBox4.Text = "Saldi"
            
        End Select
      
    End Sub
End Class
