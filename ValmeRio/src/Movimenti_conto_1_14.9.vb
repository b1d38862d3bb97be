' Fills a form's period, filter and new-value captions and translated labels, and rebuilds its
' table. When the form is first shown, it copies the period from MovimentiFiltri_Pd if IsLd
' reports that form. It then calls InizializzaTabella and Ridimensiona in that order and fills
' combo captions from shared id values through CaricaValore. Clicking SSTab1 refreshes those
' captions from the current ids, while Button1 only rebuilds and resizes the table.
' TraduciFormMovimenti_conto_1 picks tab and label captions from Id_LinguaClient, with Italian as
' the fallback, and every method except Button1_Click runs under On Error Resume Next.
Imports Ak_utility1_macro.TreatForms

Partial Friend Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form

#Region "Dichiarazione Variabili"

#End Region

    Private Sub Movimenti_conto_1_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown

        ' With On Error Resume Next, a lookup that throws leaves only that control's text as it
        ' was; the later assignments still run and the handler finishes.
        On Error Resume Next

        ' The period is copied before the table is built, so InizializzaTabella and Ridimensiona
        ' run with the dates already in DataInizio and DataFine; when IsLd is false, both boxes
        ' keep their current text.
        If IsLd("MovimentiFiltri_Pd") Then
            DataInizio.Text = MovimentiFiltri_Pd.DataInizio.Text
            DataFine.Text = MovimentiFiltri_Pd.DataFine.Text
        End If

        InizializzaTabella()
        Ridimensiona()

        ' Each caption comes from CaricaValore, given a table name, a column, a key column and one
        ' of the shared id values: filter ids for the Id_Filtra boxes and the new-value ids for
        ' the rest.
        ComboBox1.Text = CaricaValore("progetti", "Titolobreve", "ID", Id_FiltraP)
        DataCombo5.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Contatto_Nuovo)
        ' The three branch boxes read the same table and column and differ only in the shared id
        ' passed: Id_FiltraI, Id_FiltraC and Id_FiltraA.
        DataCombo7.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraI) : DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraC) : DataCombo6.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraA)

        ComboBox1.Text = CaricaValore("Progetti", "Titolobreve", "id", Id_FiltraP)
        DataCombo1.Text = CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)

        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
        ' The column argument here is an expression joining nomeconto and contoreport with a
        ' space, not a single column name.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)
        ' C_Valuta is overwritten from Id_Valuta only when IsNt returns false for it; otherwise
        ' both C_Valuta and the DCValute caption keep their earlier values.
        If Not IsNt(Id_Valuta) Then
            C_Valuta = Id_Valuta : DCValute.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

    End Sub

    ''' <summary>
    ''' This handler refills the same captions as the Shown handler, but leaves the period and
    ''' currency unchanged.
    ''' </summary>
    Private Sub SSTab1_Click(sender As System.Object, e As System.EventArgs) Handles SSTab1.Click


        On Error Resume Next

        ' The ids are read at click time, so each tab click shows whatever the shared values hold
        ' then, including changes made since the form was shown.
        ComboBox1.Text = CaricaValore("progetti", "Titolobreve", "ID", Id_FiltraP)
        DataCombo5.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", Id_Contatto_Nuovo)
        DataCombo7.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraI) : DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraC) : DataCombo6.Text = CaricaValore("elencosedi", "città", "idsede", Id_FiltraA)

        ComboBox1.Text = CaricaValore("Progetti", "Titolobreve", "id", Id_FiltraP)
        DataCombo1.Text = CaricaValore("progetti", "Titolobreve", "ID", C_Progetto)

        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_Nuova)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)

    End Sub

    ''' <summary>
    ''' Rebuilds and resizes the table without refreshing any caption or the period; with no On
    ''' Error statement here, an exception from either call is not suppressed inside this handler.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        InizializzaTabella()
        Ridimensiona()

    End Sub


    ''' <summary>
    ''' Sets tab and label captions for the client language; only text changes, and no control is
    ''' created, moved or resized.
    ''' </summary>
    Private Sub TraduciFormMovimenti_conto_1()

        On Error Resume Next

        ' Only EN, ES, PO and FR get their own captions; any other value of Id_LinguaClient falls
        ' to the Italian captions in Case Else.
        Select Case Id_LinguaClient

            Case "EN"
                _SSTab1_TabPage0.Text = "Filters"
                _SSTab1_TabPage1.Text = "New Values"
                _SSTab1_TabPage2.Text = "Report Date"
                _SSTab1_TabPage3.Text = "Field"
                Label1.Text = "Project"
                Label10.Text = "Report Date"
                Label11.Text = "Field"
                Label12.Text = "Entering Branch"
                Label15.Text = "Project"
                Label16.Text = "Only B.Items Project A---->Z"
                Label17.Text = "Find"
                ' Label2 keeps the same BADGE caption in every language branch.
                Label2.Text = "BADGE"
                Label21.Text = "Records by Account"
                Label22.Text = "Branch"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Clear filters"
                Label3.Text = "Branch"
                Label4.Text = "Field"
                Label5.Text = "Balances"
                Label6.Text = "Period"
                Label7.Text = "Currency"
                Label8.Text = "Budget"
                Label9.Text = "Deb/Creditor"

            Case "ES"
                _SSTab1_TabPage0.Text = "Filtros"
                _SSTab1_TabPage1.Text = "Nuevos Valores"
                _SSTab1_TabPage2.Text = "Informe Fecha"
                _SSTab1_TabPage3.Text = "Rama"
                Label1.Text = "Proyecto"
                Label10.Text = "Informe Fecha"
                Label11.Text = "Rama"
                Label12.Text = "Rama Introducción"
                Label15.Text = "Proyecto"
                Label16.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label17.Text = "Encontrar"
                Label2.Text = "BADGE"
                Label21.Text = "Registros de Cuenta"
                Label22.Text = "Rama Principal"
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Limpiar Filtros"
                Label3.Text = "Rama Principal"
                Label4.Text = "Rama Adm."
                Label5.Text = "Saldos"
                Label6.Text = "Período"
                Label7.Text = "Moneda"
                Label8.Text = "Presupuesto"
                Label9.Text = "Deb/Acreedor"

            Case "PO"
                _SSTab1_TabPage0.Text = "Filtros"
                _SSTab1_TabPage1.Text = "Novos Valores"
                _SSTab1_TabPage2.Text = "Data do relatório"
                _SSTab1_TabPage3.Text = "Filial"
                Label1.Text = "Projeto"
                Label10.Text = "Data do relatório"
                Label11.Text = "Filial"
                Label12.Text = "Filial de Inserção"
                Label15.Text = "Projeto"
                Label16.Text = "Somente B.Items Projeto A---->Z"
                Label17.Text = "Encontrar"
                Label2.Text = "BADGE"
                Label21.Text = "Movimentos de conta"
                Label22.Text = "Filial Comp."
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Limpar filtros"
                Label3.Text = "Filial Comp."
                Label4.Text = "Filial debitado"
                Label5.Text = "Saldos"
                Label6.Text = "Período"
                Label7.Text = "Moeda"
                Label8.Text = "Orçamento"
                Label9.Text = "Cre/Devedores"

            Case "FR"

                _SSTab1_TabPage0.Text = "Filtres"
                _SSTab1_TabPage1.Text = "Nouvelles valeurs"
                _SSTab1_TabPage2.Text = "Date du rapport"
                _SSTab1_TabPage3.Text = "Branche"
                Label1.Text = "Projet"
                Label10.Text = "Date du rapport"
                Label11.Text = "Branche"
                Label12.Text = "Branche Ins."
                Label15.Text = "Projet"
                Label16.Text = "Uniquement le projet B.Items A---->Z"
                Label17.Text = "Trouver"
                Label2.Text = "BADGE"
                Label21.Text = "Mouvements de compte"
                Label22.Text = "Branche Compétence"
                ' ChrW(&HA0) is a non-breaking space, so the colon cannot wrap away from "Vue" or
                ' "Chiffre", following the French spacing before a colon.
                Label25.Text = "Vue" & ChrW(&HA0) & ":" & ChrW(&HA0) & "Chiffre B.Items"
                Label26.Text = "Effacer les filtres"
                Label3.Text = "Branche Comp."
                Label4.Text = "Branche Adm"
                Label5.Text = "Soldes"
                Label6.Text = "Période"
                Label7.Text = "Devise"
                Label8.Text = "Budget"
                Label9.Text = "Déb/Créancier"

            Case Else

                _SSTab1_TabPage0.Text = "Filtri"
                _SSTab1_TabPage1.Text = "Nuovi Valori"
                _SSTab1_TabPage2.Text = "Data report"
                _SSTab1_TabPage3.Text = "Sede Amm."
                Label1.Text = "Progetto"
                Label10.Text = "Data report"
                Label11.Text = "Sede Amm."
                Label12.Text = "Sede Ins."
                Label15.Text = "Progetto"
                Label16.Text = "Solo B.Items Progetto A---->Z"
                Label17.Text = "Trova"
                Label2.Text = "BADGE"
                Label21.Text = "Movimenti del conto"
                Label22.Text = "Sede Competenza"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Elimina Filtri"
                Label3.Text = "Sede Comp."
                Label4.Text = "Sede Amministrativa"
                Label5.Text = "Saldi"
                Label6.Text = "Periodo"
                Label7.Text = "Valuta"
                Label8.Text = "Budget"
                Label9.Text = "Fornitore"

        End Select

    End Sub

End Class
