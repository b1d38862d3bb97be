' Declares the form's caption labels, sets their text in one of five languages, and opens the
' contact form when either data combo is double-clicked. TraduciFormi_partita_doppiaAmantiXls
' reads the shared Id_LinguaClient value and asks IsLd about this form before it changes any
' label. Both MouseDoubleClick handlers follow the same sequence. They reset shared supplier ids,
' load the contact form through TreatForms.LoadForm, copy DataCombo2's text into its Nomesocietà
' box, and then hide this form.
Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    Public WithEvents Label4 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label19 As Label
    Public WithEvents Label20 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label26 As Label
    Public WithEvents Label27 As Label
    Public WithEvents Label28 As Label
    Public WithEvents Label29 As Label
    Public WithEvents Label32 As Label
    Public WithEvents Label33 As Label
    Public WithEvents Label34 As Label
    Public WithEvents Label31 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label30 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label13 As Label
    Public WithEvents Label17 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label22 As Label


    ''' <summary>
    ''' Sets every caption on the form from Id_LinguaClient. If IsLd returns False for the form
    ''' name, it returns and leaves the captions unchanged. Each language block has to assign the
    ''' same labels. A label left out of a block keeps whatever text it already had, such as the
    ''' designer text or a language applied earlier.
    ''' </summary>
    Private Sub TraduciFormi_partita_doppiaAmantiXls()

        ' If an assignment fails, it is skipped and the remaining captions are still set.
        On Error Resume Next

        Dim nomeform As String
        ' This key is a fixed literal that starts with a lowercase i and is not taken from the
        ' class or form name, so renaming the class does not change what IsLd is asked about.
        nomeform = "i_partita_doppiaAmantiXls"
        If IsLd(nomeform) = False Then Exit Sub


        ' EN, ES, PO and FR each have their own block. Any other value gets the Italian captions.
        Select Case Id_LinguaClient

            ' For example, Id_LinguaClient "FR" sets Label1 to "Effacer les filtres", while "DE"
            ' matches no Case and gives Label1 "Elimina Filtri".
            Case "EN"

                Label1.Text = "Clear filters"
                Label10.Text = "Project"
                Label11.Text = "Doc. Date"
                Label12.Text = "Currency"
                Label13.Text = "Report D."
                ' Label14 reads "Field" here and in the Italian block, while the ES, PO and FR
                ' blocks each give it a translated caption.
                Label14.Text = "Field"
                ' Label15, Label17, Label29 and Label31 get identical text in all five blocks, so
                ' a change to any of them has to be repeated in every block to stay consistent.
                Label15.Text = "Badge"
                Label16.Text = "Until now"
                Label17.Text = "Ref nr"
                Label18.Text = "All"
                Label19.Text = "End Date"
                Label2.Text = "Description"
                ' In every block Label20 repeats Label10's text, Label23 repeats Label22's, and
                ' Label24 repeats Label2's, so each pair must be edited together if the two should
                ' still match.
                Label20.Text = "Project"
                Label21.Text = "Book Keeping"
                Label22.Text = "Branch"
                Label23.Text = "Branch"
                Label24.Text = "Description"
                Label25.Text = "Account"
                Label26.Text = "Amount"
                Label27.Text = "Start Date"
                Label28.Text = "Filters - Click on controntrollo left"
                Label29.Text = "Badge"
                Label3.Text = "Contra Account"
                Label30.Text = "Project A ----> Z"
                Label31.Text = "Digit B.Lines"
                Label32.Text = "Bank"
                Label33.Text = "Cash office"
                Label34.Text = "Curr"
                ' Label4 reads "Cassa Loco" in the PO, FR and Italian blocks alike, and only the
                ' EN and ES blocks translate it.
                Label4.Text = "Safe Local"
                Label5.Text = "Amount"
                Label6.Text = "Bank Local"
                Label7.Text = "Date"
                Label8.Text = "Budget"
                Label9.Text = "Last Record"


            Case "ES"

                Label1.Text = "Limpiar Filtros"
                Label10.Text = "Proyecto"
                Label11.Text = "Fecha Doc."
                Label12.Text = "Moneda"
                Label13.Text = "Informe D."
                Label14.Text = "Oficina cargado"
                Label15.Text = "Badge"
                Label16.Text = "Hasta ahora"
                Label17.Text = "Ref nr"
                Label18.Text = "Todos"
                Label19.Text = "Fecha Final"
                Label2.Text = "Descripción"
                Label20.Text = "Proyecto"
                Label21.Text = "Contabilidad"
                Label22.Text = "Rama"
                Label23.Text = "Rama"
                Label24.Text = "Descripción"
                Label25.Text = "Cuenta"
                Label26.Text = "Importe"
                Label27.Text = "Fecha de inicio"
                Label28.Text = "Filtros - Haga clic en controntrollo izquierda"
                Label29.Text = "Badge"
                Label3.Text = "Cuenta Contra"
                Label30.Text = "Proyecto A ----> Z"
                Label31.Text = "Digit B.Lines"
                Label32.Text = "Banco"
                Label33.Text = "Oficina Efectivo"
                Label34.Text = "Mon"
                Label4.Text = "Caja de seguridad local"
                Label5.Text = "Importe"
                Label6.Text = "Banco Locales"
                Label7.Text = "Fecha"
                Label8.Text = "Presupuesto"
                Label9.Text = "Último registro"


            ' Portuguese is keyed on "PO". A value such as "PT" falls through to the Italian
            ' block.
            Case "PO"

                Label1.Text = "Limpar filtros"
                Label10.Text = "Projeto"
                Label11.Text = "Data Doc."
                Label12.Text = "Moeda"
                Label13.Text = "Relatório D."
                Label14.Text = "Filial debitado"
                Label15.Text = "Badge"
                Label16.Text = "Até agora"
                Label17.Text = "Ref nr"
                Label18.Text = "Tudo"
                Label19.Text = "Data Final"
                Label2.Text = "Descrição"
                Label20.Text = "Projeto"
                Label21.Text = "Contabilidade"
                Label22.Text = "Filial"
                Label23.Text = "Filial"
                Label24.Text = "Descrição"
                Label25.Text = "Conta"
                Label26.Text = "Quantidade"
                Label27.Text = "Data de início"
                Label28.Text = "Filtros - Clique no controntrollo esquerda"
                Label29.Text = "Badge"
                Label3.Text = "Conta Contra"
                Label30.Text = "Projeto A ----> Z"
                Label31.Text = "Digit B.Lines"
                Label32.Text = "Banco"
                Label33.Text = "Escritório de caixa"
                ' Here Label34 gets the same text as Label12, while the other four blocks give
                ' Label34 a shorter form of Label12's caption, such as "Curr" for "Currency".
                Label34.Text = "Moeda"
                Label4.Text = "Cassa Loco"
                Label5.Text = "Quantidade"
                Label6.Text = "Banco Loco"
                Label7.Text = "Data"
                Label8.Text = "Orçamento"
                Label9.Text = "Última Rcd"


            Case "FR"

                Label1.Text = "Effacer les filtres"
                Label10.Text = "Projet"
                Label11.Text = "Date de Doc."
                Label12.Text = "Monnaie"
                Label13.Text = "Rapport D."
                Label14.Text = "Branche débité"
                Label15.Text = "Badge"
                Label16.Text = "Jusqu'ici"
                Label17.Text = "Ref nr"
                Label18.Text = "Tous"
                Label19.Text = "Date de fin"
                Label2.Text = "Description"
                Label20.Text = "Projet"
                Label21.Text = "Comptabilité"
                Label22.Text = "Branche"
                Label23.Text = "Branche"
                Label24.Text = "Description"
                Label25.Text = "Compte"
                Label26.Text = "Montant"
                Label27.Text = "Date de début"
                Label28.Text = "Filtres - Cliquez sur controntrollo gauche"
                Label29.Text = "Badge"
                Label3.Text = "Compte Contra"
                Label30.Text = "Projet A ----> Z"
                Label31.Text = "Digit B.Lines"
                Label32.Text = "Banque"
                Label33.Text = "Bureau de trésorerie"
                Label34.Text = "Monn"
                Label4.Text = "Cassa Loco"
                Label5.Text = "Montant"
                Label6.Text = "Banque Loco"
                Label7.Text = "Date"
                Label8.Text = "Budget"
                Label9.Text = "Dernière RKD"


            ' Italian is the default block.
            Case Else

                Label1.Text = "Elimina Filtri"
                Label10.Text = "Progetto"
                Label11.Text = "Data Doc."
                Label12.Text = "Valuta"
                Label13.Text = "Report D."
                Label14.Text = "Field"
                Label15.Text = "Badge"
                Label16.Text = "Sino ora"
                Label17.Text = "Ref nr"
                Label18.Text = "Tutti"
                Label19.Text = "Data Fine"
                Label2.Text = "Descrizione"
                Label20.Text = "Progetto"
                Label21.Text = "Contabilita`"
                Label22.Text = "Sede"
                Label23.Text = "Sede"
                Label24.Text = "Descrizione"
                Label25.Text = "Conto"
                Label26.Text = "Ammontare"
                Label27.Text = "Data avvio"
                Label28.Text = "Filtri - Clicca sul controntrollo a sinistra"
                Label29.Text = "Badge"
                Label3.Text = "Contro Partita"
                Label30.Text = "Progetto  A---->Z"
                Label31.Text = "Digit B.Lines"
                Label32.Text = "Banca"
                Label33.Text = "Cassa Sede"
                Label34.Text = "Val."
                Label4.Text = "Cassa Loco"
                Label5.Text = "Ammontare"
                Label6.Text = "Banca Loco"
                Label7.Text = "Data"
                Label8.Text = "Budget"
                Label9.Text = "Ultimo Rcd"


        End Select
    End Sub

    ''' <summary>
    ''' Opens the contact record form, copies the company name from DataCombo2 into it, then hides
    ''' this form.
    ''' </summary>
    Private Sub DataCombo1_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DataCombo1.MouseDoubleClick


        If Asc(eventArgs.Clicks) < 2 Then
            Exit Sub
        End If

        ' The cursor is set to Default both before and after LoadForm, so this form ends with the
        ' default cursor even if loading the contact form changes it.
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Both supplier ids are set to 0 before LoadForm, so the contact form opens with
        ' Id_Fornitore at 0.
        C_fornitoreCp = 0
        Id_Fornitore = 0

        TreatForms.LoadForm("anagrafica", True)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' The company name is written only after LoadForm returns, so it goes into the already
        ' loaded Anagrafica form.
        Anagrafica.Nomesocietà.Text = Me.DataCombo2.Text
        ' Hide keeps this form instance and its controls in memory instead of disposing them, so
        ' the form can be shown again with its current selections.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same steps as the DataCombo1 handler, except that it clears C_fornitore instead of
    ''' C_fornitoreCp.
    ''' </summary>
    Private Sub DataCombo2_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DataCombo2.MouseDoubleClick


        If Asc(eventArgs.Clicks) < 2 Then
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Only C_fornitore and Id_Fornitore are reset in this handler, so C_fornitoreCp keeps
        ' whatever value it already had.
        C_fornitore = 0
        Id_Fornitore = 0

        ' This call and the steps around it mirror the DataCombo1 handler, so any change to how
        ' the contact form is opened has to be made in both handlers.
        TreatForms.LoadForm("anagrafica", True)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Both handlers read DataCombo2, so a double-click on either combo writes the same name
        ' into Anagrafica.
        Anagrafica.Nomesocietà.Text = Me.DataCombo2.Text
        Me.Hide()
    End Sub

End Class
