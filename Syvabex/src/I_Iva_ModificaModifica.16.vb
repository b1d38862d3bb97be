' Handles keyboard and selection events for the DcBadge contact picker and the ComboBox1 lookup,
' and sets this form's captions for the client language. DcBadge keeps its chosen contact in
' C_Badge. F8 reloads its list filtered by the typed text and F9 reloads it unfiltered; both then
' restore the displayed text from C_Badge. Committing a selection or pressing Enter refreshes
' N_BadgeExp through F_Badge and moves focus to Ref_Nr. F3 on either control sets Ripeti and calls
' LoadForm, and on DcBadge it also clears Id_Fornitore and hides this form. The handlers work
' through shared variables such as sql, C_Badge, C_Conto and Ripeti rather than through
' parameters.
Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a plain F3 reacts here and opens CondizioniPagamento through LoadForm. Shift+F3 and
    ''' every other key leave the combo box untouched.
    ''' </summary>
    Private Sub ComboBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyUp

        If e.KeyCode = Windows.Forms.Keys.F3 And e.Shift = False Then

            Ripeti = True
            ' The AppStarting cursor is shown only while LoadForm runs and is set back to Default
            ' as soon as the call returns.
            Me.Cursor = Cursors.AppStarting
            Call LoadForm("CondizioniPagamento", True)

            Me.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Each key test is a separate If on a distinct key, so one key-up runs at most one block: F8
    ''' searches, F9 lists everything and F3 switches to the anagrafica form. Each block fires only
    ''' when Shift is not held.
    ''' </summary>
    Private Sub DcBadge_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcBadge.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = False Then
            ' Builds a contact list whose display column is company name plus badge, aliased as
            ' nomesocietà, and whose value column is IdContatto. The query is kept in the shared
            ' sql variable.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa and is then wrapped in % on both
            ' sides, so a match may start anywhere in the column.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcBadge.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcBadge.Text) & "%' "
            ' The combined-string test finds text that spans both fields. For example, "Acme 12"
            ' matches company "Acme" with badge "12", even though neither column contains it on
            ' its own.
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcBadge.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            ' CaricaCB2 receives the display name nomesocietà and the value name idcontatto, so
            ' the alias in the SELECT must keep the same name as the string passed here.
            Call CaricaCB2(DcBadge, sql, "nomesocietà", "idcontatto")

            ' Once reached, On Error Resume Next stays in force until the procedure exits. Any
            ' error after this point in the handler is skipped.
            On Error Resume Next
            ' After the reload, the visible text is set from contatti.nomesocietà for the current
            ' C_Badge. The box then shows the plain company name of the stored contact, not the
            ' combined list text, and not whatever was typed to search.
            DcBadge.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Badge)

        End If
        ' F9 uses the same query without the WHERE filter. It lists every contact ordered by the
        ' combined name and badge, then restores the text from C_Badge in the same way as F8.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = False Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(DcBadge, sql, "nomesocietà", "idcontatto")

            On Error Resume Next
            DcBadge.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Badge)

        End If
        ' Ripeti is set and Id_Fornitore is reset to 0 before anagrafica is loaded. LoadForm
        ' therefore starts with no supplier id carried over from this form.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = False Then
            Ripeti = True
            Id_Fornitore = 0
            Call LoadForm("anagrafica", True)
            ' This form is hidden only after LoadForm has returned, so it remains loaded and can
            ' be shown again.
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Records the committed contact as the current badge. When nothing is selected the handler
    ''' changes nothing, and C_Badge keeps its previous value.
    ''' </summary>
    Private Sub DcBadge_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DcBadge.SelectionChangeCommitted
        If DcBadge.SelectedValue Is Nothing Then

        Else
            ' Errors from this point on are skipped, so a failing assignment or F_Badge call does
            ' not stop the focus move to Ref_Nr.
            On Error Resume Next
            ' SelectedValue holds the idcontatto value column set up by CaricaCB2, so C_Badge
            ' stores the contact id, not the display text.
            C_Badge = DcBadge.SelectedValue
            ' GetItemText returns the item's display-member text, the combined company and badge,
            ' and writes it back into the editable text.
            DcBadge.Text = DcBadge.GetItemText(DcBadge.SelectedItem)
            N_BadgeExp = F_Badge(C_Badge)
            Ref_Nr.Focus()

        End If
    End Sub


    ''' <summary>
    ''' When the box gains focus and F_UsaBadge(C_Conto) is True, all of its text is selected so
    ''' typing replaces it. Any error in that check is ignored.
    ''' </summary>
    Private Sub DcBadge_Enter(eventSender As Object, eventArgs As System.EventArgs) Handles DcBadge.Enter
        On Error Resume Next

        If F_UsaBadge(C_Conto) = True Then
            DcBadge.Select(0, Len(DcBadge.Text))
        End If

    End Sub


    ''' <summary>
    ''' Handles Enter (character code 13) in the badge box. The key is marked Handled so the combo
    ''' box gets no default processing for it.
    ''' </summary>
    Private Sub DcBadge_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DcBadge.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            On Error Resume Next
            ' When IsNt(C_Conto) is true, C_Conto is set to 0 and DCBItem gets focus. The later
            ' Ref_Nr.Focus call still runs afterwards, so Ref_Nr is where focus ends up.
            If IsNt(C_Conto) Then
                C_Conto = 0
                DCBItem.Focus()
            End If
            ' N_BadgeExp is recomputed only when C_Badge passes the IsNt test. Otherwise it keeps
            ' its previous value.
            If Not IsNt(C_Badge) Then
                N_BadgeExp = F_Badge(C_Badge)

            End If
            Ref_Nr.Focus()

        End If

    End Sub
    ''' <summary>
    ''' Assigns every caption from one Select on Id_LinguaClient. EN, ES, PO and FR have their own
    ''' text sets, and any other value falls through to the Italian captions in Case Else.
    ''' </summary>
    Private Sub TraduciFormI_Iva_ModificaModifica()


        ' Errors are skipped, so one failing assignment does not leave the rest of the controls
        ' without their captions.
        On Error Resume Next


        Select Case Id_LinguaClient

            Case "EN"
                Check3.Text = "Fixed exchange"
                CheckBox1.Text = "Divert VAT to Governament"
                ' The two combo boxes and DescrizioneRiga receive a prompt word as their Text, so
                ' these assignments overwrite whatever text those controls held.
                DCIvaTrattamento.Text = "Select"
                DCSezionale.Text = "Select"
                DescrizioneRiga.Text = "Enter"
                Label1.Text = "Field"
                Label10.Text = "View: Digit B.Items"
                Label11.Text = "Description"
                Label12.Text = "Ref. Nr"
                Label13.Text = "Debit"
                Label14.Text = "Credit"
                Label15.Text = "Budget"
                Label16.Text = "Balance"
                Label17.Text = "Sectional Iva"
                Label18.Text = "Doc. Number"
                Label19.Text = "Doc. Date"
                Label2.Text = "Record Date"
                Label20.Text = "Kind of Invoice"
                Label21.Text = "Double entry"
                Label22.Text = "Branch"
                Label23.Text = "Debit"
                Label24.Text = "Credit"
                Label25.Text = "Total C/Account"
                Label26.Text = "€ Balance"
                Label27.Text = "€ CREDIT"
                Label28.Text = "€ DEBIT"
                Label29.Text = "Project"
                Label3.Text = "Report Date"
                Label30.Text = "Only B.Items Project A---->Z"
                Label31.Text = "Clear filters"
                Label32.Text = "% Deduction"
                Label33.Text = "Tax treatment"
                Label34.Text = "Rate or Art.Exemption"
                Label35.Text = "Exchange R."
                Label36.Text = "Deductable VAT"
                Label37.Text = "Terms of Payment"
                Label38.Text = "Non Ded. VAT"
                Label39.Text = "Total C/Account"
                Label4.Text = "Debit"
                Label40.Text = "Total Invoice €"
                Label41.Text = "Inv.Nr."
                Label42.Text = "Pr.Nt."
                ' Label43 reads "BADGE" in every language branch.
                Label43.Text = "BADGE"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Credit"
                Label7.Text = "Currency"
                Label8.Text = "Balance"
                Label9.Text = "Record Nr"

            Case "ES"
                Check3.Text = "Cambio fijo"
                CheckBox1.Text = "Desviar o IVA para o governo"
                DCIvaTrattamento.Text = "Selecione"
                DCSezionale.Text = "Selecione"
                DescrizioneRiga.Text = "Digitar"
                Label1.Text = "Rama Adm."
                Label10.Text = "Ver: Dígito B.Artículos"
                Label11.Text = "Descripción"
                Label12.Text = "Ref. Nº"
                Label13.Text = "Débito"
                Label14.Text = "Haber"
                Label15.Text = "Presupuesto"
                Label16.Text = "Balanza"
                Label17.Text = "Seccional Iva"
                Label18.Text = "Doc. Número"
                Label19.Text = "Fecha Doc."
                Label2.Text = "Fecha de Registro"
                Label20.Text = "Tipo Factura"
                Label21.Text = "Doble entrada"
                Label22.Text = "Rama Principal"
                Label23.Text = "Débito"
                Label24.Text = "Haber"
                Label25.Text = "Total C/Cuenta"
                Label26.Text = "€ Saldo"
                Label27.Text = "€ HABER"
                Label28.Text = "€ DEBE"
                Label29.Text = "Proyecto"
                Label3.Text = "Informe Fecha"
                Label30.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label31.Text = "Limpiar Filtros"
                Label32.Text = "% Deducción"
                Label33.Text = "Tratamiento fiscal"
                Label34.Text = "Tasa"
                Label35.Text = "Cambio"
                Label36.Text = "IVA dedutível"
                Label37.Text = "Forma de pago"
                Label38.Text = "Não Ded. CUBA"
                Label39.Text = "Total C/Cuenta"
                Label4.Text = "Débito"
                Label40.Text = "Total de Factura €"
                Label41.Text = "Nr. Fatt"
                Label42.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Deb/Acreedor"
                Label6.Text = "Haber"
                Label7.Text = "Moneda"
                Label8.Text = "Saldos"
                Label9.Text = "Nr. Registro"

            Case "PO"
                Check3.Text = "Câmbios fixo"
                CheckBox1.Text = "Desviar el IVA al gobierno"
                DCIvaTrattamento.Text = "Seleccionar"
                DCSezionale.Text = "Seleccionar"
                DescrizioneRiga.Text = "Ingresar"
                Label1.Text = "Filial debitado"
                Label10.Text = "Visualizar: Dígito B.Itens"
                Label11.Text = "Descrição"
                Label12.Text = "Ref. Nº"
                Label13.Text = "Débito"
                Label14.Text = "Have"
                Label15.Text = "Orçamento"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Corte Iva"
                Label18.Text = "Número Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Data de Entrada"
                Label20.Text = "Tipo de Fatura"
                Label21.Text = "Entrada dupla"
                Label22.Text = "Filial Comp."
                Label23.Text = "Débito"
                Label24.Text = "Have"
                Label25.Text = "Total C/Conta"
                Label26.Text = "€ Balanço"
                Label27.Text = "HAVE €"
                Label28.Text = "€ DARE"
                Label29.Text = "Projeto"
                Label3.Text = "Data do relatório"
                Label30.Text = "Somente B.Items Projeto A---->Z"
                Label31.Text = "Limpar filtros"
                Label32.Text = "% Dedução"
                Label33.Text = "Tratamento fiscal"
                Label34.Text = "Taxa"
                Label35.Text = "Cambio"
                Label36.Text = "IVA deducible"
                Label37.Text = "Forma de Pagamento"
                Label38.Text = "No Ded. IVA"
                Label39.Text = "Total C/Conta"
                Label4.Text = "Débito"
                Label40.Text = "Total fatura €"
                Label41.Text = "Nr. Fatt"
                Label42.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Have"
                Label7.Text = "Moeda"
                Label8.Text = "Saldos"
                Label9.Text = "Nr. Inscrição"

            Case "FR"
                Check3.Text = "Changer fixe"
                CheckBox1.Text = "Détourner la TVA vers le gouvernement"
                DCIvaTrattamento.Text = "Sélectionner"
                DCSezionale.Text = "Sélectionner"
                DescrizioneRiga.Text = "Entrer"
                Label1.Text = "Branche Adm"
                ' ChrW(160) is a non-breaking space placed on both sides of the colon, so the
                ' label cannot wrap between "Vue" and ":".
                Label10.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label11.Text = "Description"
                Label12.Text = "Réf. N°"
                Label13.Text = "Donner"
                Label14.Text = "Crédit"
                Label15.Text = "Budget"
                Label16.Text = "Solde du compte"
                Label17.Text = "Coupe Iva"
                Label18.Text = "Nombre Doc."
                Label19.Text = "Date de Doc."
                Label2.Text = "Date d'inscription"
                Label20.Text = "Type facture"
                Label21.Text = "Double entrée"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Donner"
                Label24.Text = "Crédit"
                Label25.Text = "Total C/Compte"
                Label26.Text = "€ Solde"
                Label27.Text = "HAVE €"
                Label28.Text = "€ DARE"
                Label29.Text = "Projet"
                Label3.Text = "Date du rapport"
                Label30.Text = "Uniquement le projet B.Items A---->Z"
                Label31.Text = "Effacer les filtres"
                Label32.Text = "Déduction%"
                Label33.Text = "Traitement fiscal"
                Label34.Text = "Taux ou Art. Exemp."
                Label35.Text = "Échange R."
                Label36.Text = "TVA déductible"
                Label37.Text = "Modes de paie"
                Label38.Text = "Non Déd. T.V.A."
                Label39.Text = "Total C/Compte"
                Label4.Text = "Donner"
                Label40.Text = "Montant Total"
                Label41.Text = "Nr. Fatt"
                Label42.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Crédit"
                Label7.Text = "Devise"
                Label8.Text = "Soldes"
                Label9.Text = "Nr inscription"

            ' Case Else covers every code not listed above, including an empty or unknown
            ' Id_LinguaClient, so the form always receives a full set of captions.
            Case Else
                Check3.Text = "Cambio Fisso"
                CheckBox1.Text = "Storna I.V.A. delle PP.AA."
                DCIvaTrattamento.Text = "Seleziona"
                DCSezionale.Text = "Seleziona"
                DescrizioneRiga.Text = "Inserisci"
                Label1.Text = "Sede Amministrativa"
                Label10.Text = "Visualizza: Digit B.Items"
                Label11.Text = "Descrizione"
                Label12.Text = "Ref. Nr"
                Label13.Text = "Dare"
                Label14.Text = "Avere"
                Label15.Text = "Budget"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Sezionale Iva"
                Label18.Text = "Numero Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Data Registrazione"
                Label20.Text = "Tipo Fattura"
                Label21.Text = "PartitaDoppia"
                Label22.Text = "Sede Competenza"
                Label23.Text = "Dare"
                Label24.Text = "Avere"
                Label25.Text = "Totale C/partite"
                Label26.Text = "€ Saldo"
                Label27.Text = "€ AVERE"
                Label28.Text = "€ DARE"
                Label29.Text = "Progetto"
                Label3.Text = "Data report"
                Label30.Text = "Solo B.Items Progetto A---->Z"
                Label31.Text = "Elimina Filtri"
                Label32.Text = "% Detrazione"
                Label33.Text = "Trattamento Iva"
                Label34.Text = "Aliquota o Art. L.633"
                Label35.Text = "T. Cambio"
                Label36.Text = "Iva Deducibile"
                Label37.Text = "Modalità pagamento"
                Label38.Text = "Iva Non Ded."
                Label39.Text = "Totale C/partite"
                Label4.Text = "Dare"
                Label40.Text = "Totale F. in €"
                Label41.Text = "Nr. Fatt"
                Label42.Text = "PR. Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Fornitore"
                Label6.Text = "Avere"
                Label7.Text = "Valuta"
                Label8.Text = "Saldo"
                Label9.Text = "Nr registrazione"

        End Select

    End Sub


End Class
