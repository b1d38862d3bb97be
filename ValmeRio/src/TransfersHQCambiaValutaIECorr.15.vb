' Lets the user pick a display language for this currency-exchange form and relabels its captions
' to match. Entering the language combo fills it with the choices and preloads the current
' language from F_Lingua(""). Choosing an item, or pressing Enter or Tab with text present, hides
' the combo and calls TraduciFormTransfersHQCambiaValutaIECorr. That routine picks the caption set
' from Id_LinguaClient, not from the combo's text, so the two must agree for the chosen language
' to show.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each label and group box declared here gets a new caption in every branch of the translation
	''' routine; WithEvents lets Handles clauses bind to them.
	''' </summary>
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label31 As System.Windows.Forms.Label
	Public WithEvents Label32 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents Frame7 As System.Windows.Forms.GroupBox
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label

    ''' <summary>
    ''' Fires when the user picks an item from the list, so it mirrors what KeyPress does for typed
    ''' input.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		' An empty combo means no language has been chosen, so the form is left untouched.
		If ComboLingua.Text <> "" Then
			
			With ComboLingua
				' Hiding the combo removes the language picker once a choice is made; nothing
				' shown here makes it visible again.
				ComboLingua.Visible = False
			End With
			
			' Captions follow Id_LinguaClient, so a value left unchanged reapplies the same
			' caption set.
			TraduciFormTransfersHQCambiaValutaIECorr()
			
		End If
	End Sub

    ''' <summary>
    ''' Runs each time the combo gains focus, rebuilding its list before the user chooses.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        ' Any failure here, for example from F_Lingua, is skipped and the remaining setup still
        ' runs.
        On Error Resume Next

        With ComboLingua
            ' Clearing first keeps repeated focus from stacking duplicate EN/ES/IT entries.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ' The combo starts on the language F_Lingua reports for an empty argument, so the current
        ' choice is shown rather than a blank.
        ComboLingua.Text = F_Lingua("")

        With ComboLingua
            ' Selecting the whole text lets the user overwrite it by typing; if the text is empty
            ' the length is 0 and nothing is selected.
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Handles keyboard confirmation, so typing a code and pressing Enter or Tab behaves like
    ''' picking from the list.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        ' The key character is converted to its character code so it can be compared against the
        ' Keys values.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' The Enter character has code 13 and Tab has code 9, which match the numeric values of
        ' Keys.Enter and Keys.Tab; other keys fall through and are typed normally.
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then

            ' Marking the key handled stops the combo from processing Enter or Tab itself.
            eventArgs.Handled = True

            ' Without typed or selected text the key is still swallowed, but no relabelling
            ' happens.
            If ComboLingua.Text <> "" Then

                With ComboLingua
                    ComboLingua.Visible = False
                End With

                ' Same path as a list selection, so both ways of choosing end in one caption
                ' update.
                TraduciFormTransfersHQCambiaValutaIECorr()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Rewrites every visible caption from one language table, chosen by Id_LinguaClient.
    ''' </summary>
    Private Sub TraduciFormTransfersHQCambiaValutaIECorr()

        ' A failed assignment is skipped and the later captions are still set, so one bad control
        ' cannot leave the form half in the old language.
        On Error Resume Next

        ' The combo offers only EN, ES and IT, but this switch also handles PO and FR, which apply
        ' only when Id_LinguaClient already holds them.
        Select Case Id_LinguaClient

            ' English captions; Label10 and Label11 get the generic text "Field" here, as they do
            ' in the default branch.
            Case "EN"
                Descrizione.Text = "Change of currency"
                Frame5.Text = "Change"
                Frame7.Text = "Currency received"
                Label1.Text = "Date"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Exchange Rate"
                Label13.Text = "Account"
                Label14.Text = "Debit to"
                Label16.Text = "Project"
                Label17.Text = "Net received"
                Label18.Text = "Local Expenditure"
                Label19.Text = "Exchange Rate"
                Label2.Text = "Project"
                Label20.Text = "Received"
                Label21.Text = "Exchange of currency"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenditure"
                Label25.Text = "Credit to"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Branch"
                Label30.Text = "Change difference"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Currency"
                Label5.Text = "Description"
                Label6.Text = "Amount in Currency"
                Label8.Text = "Contra Value in €"
                Label9.Text = "Contra Value LiFo  in €"
                
            ' Spanish branch; Label22 and Label3 get " Filial" with a leading space, which shows
            ' as indent in the label.
            Case "ES"
                Descrizione.Text = "Cambio de moneda"
                Frame5.Text = "Cambiar"
                Frame7.Text = "Moneda recibida"
                Label1.Text = "Fecha"
                Label10.Text = "Oficina cargado"
                Label11.Text = "Oficina cargado"
                Label12.Text = "T. de cambio"
                Label13.Text = "Conta"
                Label14.Text = "Débito para"
                Label16.Text = "Projeto"
                Label17.Text = "Neta recibida"
                Label18.Text = "Gasto local"
                Label19.Text = "T. de cambio"
                Label2.Text = "Projeto"
                Label20.Text = "Recebido"
                Label21.Text = "Troca de moeda"
                Label22.Text = " Filial"
                Label23.Text = "Moeda"
                Label24.Text = "Gasto"
                Label25.Text = "Crédito para"
                Label26.Text = "Rkd Nº."
                Label3.Text = " Filial"
                Label30.Text = "Diferença Cambio"
                Label31.Text = "Diferencia"
                Label32.Text = "InfoEuro F10"
                Label4.Text = "Moeda"
                Label5.Text = "Descripción"
                Label6.Text = "Valor em moeda"
                Label8.Text = "Contravalor en €"
                Label9.Text = "Valor Contra LiFo en €"
			
		' PO branch; it sets the same 30 captions as the others, so adding a control means adding
		' it to each branch.
		Case "PO"
                Descrizione.Text = "Cambio de moneda"
                Frame5.Text = "Cambiar"
                Frame7.Text = "Moeda recebida"
                Label1.Text = "Data"
                Label10.Text = "Filial debitado"
                Label11.Text = "Filial debitado"
                Label12.Text = "Taxa de câmbio"
                Label13.Text = "Cuenta"
                Label14.Text = "Débito a"
                Label16.Text = "Proyecto"
                Label17.Text = "Líquido recebido"
                Label18.Text = "Despesas Locais"
                Label19.Text = "Taxa de câmbio"
                Label2.Text = "Proyecto"
                Label20.Text = "Recibió"
                Label21.Text = "Cambio de moneda"
                Label22.Text = "Rama"
                Label23.Text = "Divisa"
                Label24.Text = "Despesa"
                Label25.Text = "Crédito a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Rama"
                Label30.Text = "Diferencia Cambio"
                Label31.Text = "Diferença"
                Label32.Text = "InfoEuro F10"
                Label4.Text = "Divisa"
                Label5.Text = "Descrição"
                Label6.Text = "Cantidad en moneda"
                Label8.Text = "Contra Valor em €"
                Label9.Text = "Contra Valor LiFo em €"
			
		' French branch; Label26 gets "Numéro de série" where the other branches use a "Rkd Nr."
		' form.
		Case "FR"
                Descrizione.Text = "Changement de devise"
                Frame5.Text = "Changement"
                Frame7.Text = "Devise reçue"
                Label1.Text = "Date"
                Label10.Text = "Branche débité"
                Label11.Text = "Branche débité"
                Label12.Text = "Taux de change"
                Label13.Text = "Compte"
                Label14.Text = "Débit à"
                Label16.Text = "Projet"
                Label17.Text = "Net reçu"
                Label18.Text = "Dépenses locales"
                Label19.Text = "Taux de change"
                Label2.Text = "Projet"
                Label20.Text = "Reçu"
                Label21.Text = "Échange de devises"
                Label22.Text = "Oficine"
                Label23.Text = "Devise"
                Label24.Text = "Dépense"
                Label25.Text = "Crédit à"
                Label26.Text = "Numéro de série"
                Label3.Text = "Oficine"
                Label30.Text = "Différence Changem."
                Label31.Text = "Différence"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Devise"
                Label5.Text = "Description"
                Label6.Text = "Montant en devise"
                Label8.Text = "Contre-valeur en €"
                Label9.Text = "Contre-valeur LiFo en €"
			
		' Italian captions are the fallback, used for "IT" and for any other value, including an
		' empty Id_LinguaClient.
		Case Else
                Descrizione.Text = "Cambio Valuta"
                Frame5.Text = "Cambio"
                Frame7.Text = "Valuta Ricevuta"
                Label1.Text = "Data"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Tasso di Cambio"
                Label13.Text = "Conto"
                Label14.Text = "Addeb. A"
                Label16.Text = "Progetto"
                Label17.Text = "Netto Ricevuto"
                Label18.Text = "Oneri Locali"
                Label19.Text = "Tasso di Cambio"
                Label2.Text = "Progetto"
                Label20.Text = "Received"
                Label21.Text = "Cambi Valuta"
                Label22.Text = "Sede"
                Label23.Text = "Valuta"
                Label24.Text = "Oneri"
                Label25.Text = "Accredita a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Sede"
                Label30.Text = "Diff.Cambio"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Valuta"
                Label5.Text = "Description"
                Label6.Text = "Importo in Currency"
                Label8.Text = "Contra Value in €"
                Label9.Text = "Contra Value LiFo  in €"
			
		End Select
		
	End Sub

End Class
