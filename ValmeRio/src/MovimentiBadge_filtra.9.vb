' Opens a badge cost reconciliation from a filter form and translates the form's captions. A
' button click checks the account field C_Conto and the badge field N_Badge, then copies them into
' the shared variables Id_conto and P_Badge. It loads m_ConciliaBadge through LoadForm, copies
' this form's date range into it, refreshes it and hides this form. A separate routine sets every
' caption from fixed strings chosen by the client language code Id_LinguaClient. The order matters
' on the button path: the shared values are written before LoadForm, and the dates are written
' only after it returns.
Partial Friend Class MovimentiBadge_filtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exits silently, with no message, when IsNt is true for either the account or the badge
    ''' field, so nothing is copied or opened until both pass.
    ''' </summary>
    Private Sub Command24_Click(sender As Object, e As EventArgs) Handles Command24.Click
        If IsNt(C_Conto) Then Exit Sub
        If IsNt(N_Badge) Then Exit Sub
        ' Id_conto and P_Badge are not declared in this class; they are set before LoadForm runs,
        ' so they already hold the current account and badge when the other form is loaded.
        Id_conto = C_Conto

        P_Badge = N_Badge

        ' Repeats the check on the copied values; if it fails here, the shared variables keep the
        ' newly written values but no form is opened.
        If IsNt(Id_conto) Then Exit Sub
        If IsNt(P_Badge) Then Exit Sub
        ' The date assignments below come after this call so that they are written into the form
        ' as loaded, not before it exists.
        LoadForm("m_ConciliaBadge", True)
        ' From this point, any failing assignment is skipped and the next line runs, so Me.Hide is
        ' still reached even when a field on M_ConciliaBadge cannot be set.
        On Error Resume Next
        M_ConciliaBadge.DataInizio.Text = DataInizio.Text
        M_ConciliaBadge.DataFine.Text = DataFine.Text
        ' Only DataInizio takes the start date; Data and the three report and origin fields all
        ' take the end date. For example, with a start text S and an end text E, one field
        ' receives S and the other five receive E.
        M_ConciliaBadge.Data.Text = DataFine.Text
        M_ConciliaBadge.Data_report.Text = DataFine.Text
        M_ConciliaBadge.DataOrigine.Text = DataFine.Text
        M_ConciliaBadge.DatareportOrigine.Text = DataFine.Text
        M_ConciliaBadge.Refresh()
        ' Hide leaves this form and its filter values in memory instead of closing and disposing
        ' it.
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Chooses captions by exact match on the language code: EN, ES, PO and FR each have a branch,
    ''' and any other code gets the Italian captions in Case Else.
    ''' </summary>
    Private Sub TraduciFormMovimentiBadge_filtra()
        ' Errors are ignored, so one failing caption assignment does not stop the remaining
        ' captions from being set.
        On Error Resume Next

        ' Every branch sets the same controls, so a caption added in one branch must also be added
        ' to the other four; otherwise that control keeps whatever text it had for that language.
        Select Case Id_LinguaClient
            Case "EN"
                ' Inizio traduzione
                Command24.Text = "Reconciles costs by BADGE - Cost Effective"
                Filters.Text = "Filters"
                Label1.Text = "Find amount"
                Label10.Text = "Field"
                Label11.Text = "String"
                Label12.Text = "Curr"
                Label13.Text = "View BADGE Balances"
                Label14.Text = "Balances  BADGE and Type Anagr. "
                Label15.Text = "Project"
                Label16.Text = "Kind Deb/Creditor"
                Label17.Text = "Exclude Closures"
                Label18.Text = "B.Items Balances"
                Label2.Text = "Account"
                Label21.Text = "Records for the B.Item - BADGE"
                Label22.Text = "Branch"
                Label3.Text = "BADGE"
                Label32.Text = "Balance <> 0"
                Label37.Text = "View Movement Details"
                Label4.Text = "Balances  B.Items and Projects"
                Label5.Text = "Balances"
                Label6.Text = "Date"
                Label7.Text = "Use Summary Date"
                Label9.Text = "BADGE Empty"
                TabPage1.Text = "Date and Flags"
            Case "ES"
                ' Inizio traduzione
                Command24.Text = "Reconcilia cuesta Placa - Rentable"
                Filters.Text = "Filtros"
                Label1.Text = "encontrar cantidad"
                Label10.Text = "Oficina cargado"
                Label11.Text = "Cadena"
                Label12.Text = "Moeda"
                Label13.Text = "Ver venta de BADGEs"
                Label14.Text = "BADGE y tipo Anagr. Ventas"
                Label15.Text = "Projeto"
                Label16.Text = "Tipo Deb/Acreedores"
                Label17.Text = "Excluir Cierres"
                Label18.Text = "Saldos de artículos"
                Label2.Text = "Conta"
                Label21.Text = "Registros para el artículo B - BADGE"
                Label22.Text = " Filial"
                Label3.Text = "BADGE"
                Label32.Text = "Saldos <> 0"
                Label37.Text = "Ver detalles del movimiento"
                Label4.Text = "Saldos de artículos y proyectos."
                Label5.Text = "Saldos"
                Label6.Text = "Fecha"
                Label7.Text = "Use Fecha Balance"
                Label9.Text = "BADGE vacía"
                TabPage1.Text = "Fecha e Flag"
            Case "PO"
                Command24.Text = "Reconcilia custa BADGE - Custo Efetivo"
                Filters.Text = "Filtros"
                Label1.Text = "Encontrar valor"
                Label10.Text = "Filial debitado"
                Label11.Text = "Corda"
                Label12.Text = "Divisa"
                Label13.Text = "Ver promoção de BADGEs"
                Label14.Text = "BADGE e tipo Anagr. "
                Label15.Text = "Proyecto"
                Label16.Text = "Type Cre/Devedores"
                Label17.Text = "Excluir Closures"
                Label18.Text = "Saldos de itens"
                Label2.Text = "Cuenta"
                Label21.Text = "Registros para o B.Item - BADGE"
                Label22.Text = "Rama"
                Label3.Text = "BADGE"
                Label32.Text = "Saldo <> 0"
                Label37.Text = "Ver detalhes do movimento"
                Label4.Text = "Saldos de itens e projetos"
                Label5.Text = "Saldos"
                Label6.Text = "Data"
                Label7.Text = "Selecione com Data Balanço"
                Label9.Text = "BADGE vazio"
                TabPage1.Text = "Data y Flag"
            Case "FR"
                Command24.Text = "Coûte réconcilie BADGE - Rentable"
                Filters.Text = "Filtres"
                Label1.Text = "Trouver le montant"
                Label10.Text = "Branche débité"
                Label11.Text = "Chaîne"
                Label12.Text = "Dev"
                Label13.Text = "Voir la vente de BADGEs"
                Label14.Text = "Soldes Insigne et type Anagr."
                Label15.Text = "Projet"
                Label16.Text = "Type Déb/Créancier"
                Label17.Text = "Exclure Serrar"
                Label18.Text = "Soldes d'articles"
                Label2.Text = "Compte"
                Label21.Text = "Records pour le B.Item - BADGE"
                Label22.Text = "Oficine"
                Label3.Text = "BADGE"
                Label32.Text = "Solde <> 0"
                Label37.Text = "Afficher les détails du mouvement"
                Label4.Text = "Soldes d'articles et de projets"
                Label5.Text = "Soldes"
                Label6.Text = "Date"
                Label7.Text = "Sélectionnez avec date Bilan"
                Label9.Text = "BADGE vide"
                TabPage1.Text = "Date et Flag"
            ' Default branch, also reached when Id_LinguaClient holds a code not listed above.
            Case Else
                Command24.Text = "Concilia Costi BADGE - Costi Effettivi"
                Filters.Text = "Filters"
                Label1.Text = "Find Importo"
                Label10.Text = "Field"
                Label11.Text = "String"
                Label12.Text = "Val"
                Label13.Text = "Visualizza Saldi BADGE"
                Label14.Text = "Saldi BADGE e Tipo Anagr"
                Label15.Text = "Progetto"
                Label16.Text = "Tipo contatto"
                Label17.Text = "Escludi Scritture di Fine Es."
                Label18.Text = "Saldi B.Items"
                Label2.Text = "Conto"
                Label21.Text = "Records for the B.Item - BADGE"
                Label22.Text = "Sede"
                Label3.Text = "BADGE"
                Label32.Text = "Saldo <> 0"
                Label37.Text = "Visualizza Dettaglio Movimenti"
                Label4.Text = "Saldi B.Items e Progetti"
                Label5.Text = "Saldi"
                Label6.Text = "Data"
                Label7.Text = "Seleziona con Data Bilancio"
                Label9.Text = "BADGE Vuoto"
                TabPage1.Text = "Date e Flags"
        End Select
        ' Fine traduzione
    End Sub

End Class
