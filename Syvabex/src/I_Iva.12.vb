' Partial form class that drives keyboard navigation and lookups for an invoice VAT entry form,
' and sets its captions to the client language. The key handlers react to Enter (and Tab on the
' payment combo) to move focus along a fixed order, such as description, then amounts, and payment
' terms, then document date. F3 opens another form through LoadForm after setting Ripeti, and
' F8/F9 rebuild the badge combo from the contatti table with CaricaCB2. Selections are stored in
' class-level variables, C_Pagamento and C_Badge, which the Enter handlers read back to redisplay
' the chosen text. Badge selection also recomputes N_BadgeExp through F_Badge before focus moves
' to Ref_Nr.
Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

#Region "DescrizioneRiga"
    ''' <summary>
    ''' Enter on the row description moves focus to the next field in the entry order and does
    ''' nothing for other keys.
    ''' </summary>
    Private Sub DescrizioneRiga_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneRiga.KeyPress
        ' 13 is the Enter key code; every other key is left to the TextBox's normal handling.
        If Asc(e.KeyChar) <> 13 Then Exit Sub
        ' Marking the key handled stops the Enter character from reaching the TextBox.
        e.Handled = True
        ' An empty description (as judged by IsNt) keeps the focus here, so the row cannot be
        ' passed without one.
        If IsNt(DescrizioneRiga.Text) = True Then Exit Sub
        ' In a single-line If, both Focus and Exit Sub are conditional, so the amount fields below
        ' are reached only while DataCombo3 is disabled.
        If DataCombo3.Enabled = True Then DataCombo3.Focus() : Exit Sub
        ' With C_traiva = 1 and tipoiva "A" or "VR", only ImportoPrelievi is enabled and focused;
        ' any other combination enables both amounts and focuses ImportoDepositi. Both operands of
        ' And are always evaluated.
        If C_traiva = 1 And (tipoiva = "A" Or tipoiva = "VR") Then
            ImportoPrelievi.Enabled = True
            ImportoPrelievi.Focus()
        Else
            ImportoPrelievi.Enabled = True
            ImportoDepositi.Enabled = True
            ImportoDepositi.Focus()
        End If
    End Sub

#End Region

#Region "CondizioniPagamento"
    ''' <summary>
    ''' On entering the payment combo, its text is reset to the description matching the stored
    ''' C_Pagamento, so the box always starts from the committed choice.
    ''' </summary>
    Private Sub ComboBox1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboBox1.Enter
        ' Any error from the lookup is ignored, leaving the previous text in place while the
        ' select-all still runs.
        On Error Resume Next
        ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione",
                                      "Idpagamento", C_Pagamento)
        ' Selecting the whole text lets the first keystroke replace it.
        With ComboBox1 : .Select(0, Len(.Text)) : End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) leaves the payment combo for DataFattura; other keys pass through.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then Exit Sub
        e.Handled = True
        DataFattura.Focus()
    End Sub

    ''' <summary>
    ''' Runs only when the user commits a list choice, not on typing.
    ''' </summary>
    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        ' A Nothing SelectedValue leaves C_Pagamento unchanged.
        If ComboBox1.SelectedValue Is Nothing Then Exit Sub
        ' The stored value is the one read back by ComboBox1_Enter, so the two handlers stay
        ' consistent.
        C_Pagamento = ComboBox1.SelectedValue
        ' GetItemText returns the displayed text of the item, so the box shows the description
        ' rather than the key.
        ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.SelectedItem)
        DataFattura.Focus()
    End Sub

    ''' <summary>
    ''' Plain F3 (Shift not held) opens the payment-conditions form; Shift+F3 does nothing here.
    ''' </summary>
    Private Sub ComboBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.F3 And e.Shift = False Then
            ' Ripeti is set before LoadForm runs, so it is already True when the other form loads.
            Ripeti = True
            ' The AppStarting cursor covers the time LoadForm takes and is reset to Default
            ' afterwards.
            Me.Cursor = Cursors.AppStarting
            LoadForm("CondizioniPagamento", True)
            Me.Cursor = Cursors.Default
        End If
    End Sub

#End Region

#Region "DcBadge"

    ''' <summary>
    ''' The badge text is selected on entry only when F_UsaBadge returns True for the current
    ''' C_Conto.
    ''' </summary>
    Private Sub DcBadge_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBadge.Enter
        On Error Resume Next
        If F_UsaBadge(C_Conto) = True Then
            With DcBadge : .Select(0, Len(.Text)) : End With
        End If
    End Sub
    Private Sub DcBadge_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBadge.KeyPress

        ' Only Enter is handled; the badge value itself is set by
        ' DcBadge_SelectionChangeCommitted.
        If Asc(e.KeyChar) <> 13 Then Exit Sub
        e.Handled = True
        On Error Resume Next
        ' Both C_Conto = 0 and DCBItem.Focus run only when IsNt(C_Conto) is True, but the method
        ' still ends by focusing Ref_Nr.
        If IsNt(C_Conto) = True Then C_Conto = 0 : DCBItem.Focus()
        ' N_BadgeExp is recomputed from C_Badge only when a badge has been stored.
        If IsNt(C_Badge) = False Then N_BadgeExp = F_Badge(C_Badge)
        ' With On Error Resume Next active, focus reaches Ref_Nr even if F_Badge raises an error.
        Ref_Nr.Focus()
    End Sub
    ''' <summary>
    ''' Function keys reload the badge list: F8 filters by the typed text, F9 loads every contact,
    ''' and F3 opens the registry form.
    ''' </summary>
    Private Sub DcBadge_KeyUp(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcBadge.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = False Then
            ' The query lists each contact with a display column made of NomeSocietà, a space and
            ' Badge, aliased as nomesocietà.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text passes through Controlla_Likestringa before being placed inside
            ' '%...%', so it matches anywhere in the field.
            sql = sql & vbCrLf & " nomesocietà like '%" & _
            Controlla_Likestringa(DcBadge.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & _
            Controlla_Likestringa(DcBadge.Text) & "%' "
            ' Matching the concatenation too lets text that spans the name and badge hit: for
            ' NomeSocietà "Rossi" and Badge "B12", the typed text "si B1" matches "Rossi B12" but
            ' neither field alone.
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & _
            Controlla_Likestringa(DcBadge.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            ' CaricaCB2 fills DcBadge with nomesocietà as the displayed column and idcontatto as
            ' the value.
            CaricaCB2(DcBadge, sql, "nomesocietà", "idcontatto")
            ' Error suppression starts only after CaricaCB2, so a failure while loading the list
            ' is not suppressed, but a failed text lookup is.
            On Error Resume Next
            ' After reloading, the text is set to the contatti.nomesocietà value for the stored
            ' C_Badge, not to the concatenated display text.
            DcBadge.Text = CaricaValore("contatti", "nomesocietà",
                             "idcontatto", C_Badge)
        End If
        ' F9 runs the same query without the WHERE clause, so the typed text is ignored and every
        ' contact is listed in the same order.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = False Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcBadge, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            DcBadge.Text = CaricaValore("contatti", "nomesocietà",
                             "idcontatto", C_Badge)
        End If
        ' Plain F3 clears Id_Fornitore, opens the anagrafica form and hides this form.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = False Then
            Ripeti = True
            ' Id_Fornitore is zeroed before LoadForm, so the value is already 0 when the
            ' anagrafica form loads.
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            ' Hide keeps this form alive, so its field values remain when it is shown again.
            Me.Hide()

        End If
    End Sub



    ''' <summary>
    ''' Committing a badge stores its key, refreshes the badge value and moves on to the reference
    ''' number.
    ''' </summary>
    Private Sub DcBadge_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBadge.SelectionChangeCommitted

        ' A Nothing SelectedValue leaves C_Badge and N_BadgeExp unchanged.
        If DcBadge.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        C_Badge = DcBadge.SelectedValue
        DcBadge.Text = DcBadge.GetItemText(DcBadge.SelectedItem)
        ' N_BadgeExp is recomputed straight away, so it always follows the latest committed
        ' C_Badge.
        N_BadgeExp = F_Badge(C_Badge)
        Ref_Nr.Focus()


    End Sub
#End Region

    ''' <summary>
    ''' Sets the captions of the form's labels, check boxes and two combos to the language in
    ''' Id_LinguaClient.
    ''' </summary>
    Private Sub TraduciFormI_Iva()
        ' A failing assignment is skipped and the remaining captions are still set.
        On Error Resume Next
        ' The codes EN, ES, PO and FR get their own captions; any other value, including an empty
        ' one, falls through to Italian.
        Select Case Id_LinguaClient
            Case "EN" 'Traduzioni Inglese

                Check3.Text = "Fixed exchange"
                CheckBox1.Text = "Divert VAT to Governament"
                DCIvaTrattamento.Text = "Select"
                DCSezionale.Text = "Select"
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
                Label21.Text = "VAT Register"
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
                Label41.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Credit"
                Label7.Text = "Currency"
                Label8.Text = "Balance"
                Label9.Text = "Record Nr"


            Case "ES" 'Traduzioni Spagnolo

                Check3.Text = "Cambio fijo"
                CheckBox1.Text = "Desviar o IVA para o governo"
                DCIvaTrattamento.Text = "Selecione"
                DCSezionale.Text = "Selecione"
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
                Label41.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Deb/Acreedor"
                Label6.Text = "Haber"
                Label7.Text = "Moneda"
                Label8.Text = "Saldos"
                Label9.Text = "Nr. Registro"

            Case "PO" 'Traduzioni Portoghese

                Check3.Text = "Câmbios fixo"
                CheckBox1.Text = "Desviar el IVA al gobierno"
                DCIvaTrattamento.Text = "Seleccionar"
                DCSezionale.Text = "Seleccionar"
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
                Label41.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Have"
                Label7.Text = "Moeda"
                Label8.Text = "Saldos"
                Label9.Text = "Nr. Inscrição"

            Case "FR" 'Traduzioni Francese

                Check3.Text = "Changer fixe"
                CheckBox1.Text = "Détourner la TVA vers le gouvernement"
                DCIvaTrattamento.Text = "Sélectionner"
                DCSezionale.Text = "Sélectionner"
                Label1.Text = "Branche Adm"
                ' ChrW(160) is a non-breaking space, so "Vue :" stays on one line with the colon,
                ' as French spacing uses.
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
                Label41.Text = "Pr.Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Crédit"
                Label7.Text = "Devise"
                Label8.Text = "Soldes"
                Label9.Text = "Nr inscription"

            ' Italian is the fallback, so a new language code without its own Case shows Italian
            ' captions.
            Case Else
                'Conferma le traduzioni Italiano
                Check3.Text = "Cambio Fisso"
                CheckBox1.Text = "Storna I.V.A. delle PP.AA."
                DCIvaTrattamento.Text = "Seleziona"
                DCSezionale.Text = "Seleziona"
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
                Label40.Text = "Totale F. in"
                Label41.Text = "PR. Nt."
                Label43.Text = "BADGE"
                Label5.Text = "Fornitore"
                Label6.Text = "Avere"
                Label7.Text = "Valuta"
                Label8.Text = "Saldo"
                Label9.Text = "Nr registrazione"


        End Select

    End Sub
End Class
