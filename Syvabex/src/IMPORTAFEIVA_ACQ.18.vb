' Shows the postings of one transaction for the current site in DataGrid6, lets the user pick a
' row from it, and opens a form that distributes the cost, choosing which form from that row.
' RidimensionaRipartisci queries and binds the rows using the shared Id_SedeGlobale and
' N_transizioneRipartita. DataGrid6_DoubleClick copies the chosen row's transaction number, site
' and transaction id into shared variables. Command2_Click then reads those variables to decide
' which form to load. The grid's hidden columns exist so the double-click handler can read those
' ids, so the query's column list, the grid layout and the handler must stay in step.
' TraduciFormImportaFEIVA_ACQ sets the form's captions for the client language.
Imports System.Data.SqlClient
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    Private Sub RidimensionaRipartisci()

        ' Any failing step from the query to the binding jumps to ErroreCaricamento, which shows
        ' the error to the user. The column layout further down still skips failing steps
        ' silently.
        On Error GoTo ErroreCaricamento

        ' When IsNothing.IsNt is True for the site id, the method returns before any query runs,
        ' and the grid keeps whatever it showed before.
        If IsNothing.IsNt(Identificasede.Id_SedeGlobale) Then Exit Sub

        ' The same early return applies to the transaction number, so both shared values must be
        ' set before this method is called.
        If IsNothing.IsNt(Controlla_correzione_Buste.N_transizioneRipartita) Then Exit Sub
        ' The columns come out in the order of this SELECT: 0 NumeroTransazione, 1
        ' DataTransazione, 2 Datareport, 3 Description, 4 IdSede, 5 titolobreve, 6 tipoiva, 7
        ' seziva, 8 IdTransazione, 9 Importo. The layout code below addresses columns by these
        ' positions, so reordering this list moves captions, widths and formats onto the wrong
        ' data.
        TblInput = "SELECT "
        TblInput = TblInput + " NumeroTransazione, "
        TblInput = TblInput + " DataTransazione, "
        TblInput = TblInput + " Datareport, "
        TblInput = TblInput + " Partitadoppia.Description, "
        TblInput = TblInput + " Partitadoppia.IdSede, "
        TblInput = TblInput + " progetti.titolobreve,"
        TblInput = TblInput + " tipoiva, "
        TblInput = TblInput + " seziva, "
        ' Importo is the signed net of the posting line. For example, 0 deposited and 120.50
        ' withdrawn gives -120.50, and 200 deposited and 0 withdrawn gives 200.00.
        TblInput = TblInput + " IdTransazione,(eurodepositi-europrelievi) as Importo "
        TblInput = TblInput + " From Partitadoppia"
        TblInput = TblInput + " inner join conti on conti.idconto = Partitadoppia.idconto"
        ' These are inner joins, so a posting whose account or reporting project has no matching
        ' row is left out of the grid entirely.
        TblInput = TblInput + " inner join progetti on progetti.id = Partitadoppia.idprogettorendiconto"
        TblInput = TblInput + "  where "
        ' The parentheses keep the OR inside them, so the site and transaction filters apply to
        ' both idmastro values rather than only to the second.
        TblInput = TblInput + "  (conti.idmastro = 1 or conti.idmastro = 4) "
        ' Site and transaction number are sent as the parameters bound below, not pasted into the
        ' SQL text.
        TblInput = TblInput + " and (Partitadoppia.IdSede = @IdSede)"
        TblInput = TblInput + "  and  (NumeroTransazione = @NumeroTransazione)"
        TblInput = TblInput + " ORDER BY NumeroTransazione, DataTransazione"

        Apri_Cs()
        Dim Dtsp_RG1 As New DataTable
        Command06 = cs.CreateCommand()
        Command06.CommandText = TblInput
        Command06.Parameters.AddWithValue("@IdSede", Id_SedeGlobale)
        Command06.Parameters.AddWithValue("@NumeroTransazione", N_transizioneRipartita)

        Dtsp_RG1.Clear()
        ' Load reads the whole result into the in-memory table, so the grid no longer depends on
        ' the reader. A transaction with no matching rows yields a table with its columns but no
        ' rows.
        Dtsp_RG1.Load(Command06.ExecuteReader)
        Command06.Dispose()
        DataGrid6.InitializeLifetimeService()

        ' Each call builds a new table and BindingSource, which replaces the previous binding
        ' instead of adding to it.
        Dim MydataView As BindingSource = New BindingSource(Dtsp_RG1, Nothing)

        DataGrid6.ReadOnly = False
        DataGrid6.DataSource = MydataView

        If Not DataGrid6.DataSource Is Nothing Then
            For Each list As DataGridViewColumn In DataGrid6.Columns
                ' Every column gets an auto-filter header cell, built from its existing header
                ' cell, and a 10.2-pixel font. This happens before captions are set below, so
                ' those captions land on the new header cells.
                list.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(list.HeaderCell)
                list.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If

        ' Unlike the F12 key, this affects only rows added after this point.
        DataGrid6.RowTemplate.Height = 19


        ' The connection can be closed here because all rows are already held in Dtsp_RG1.
        Cs_close(cs, Command06)
        ' The grid as a whole and then each column are made read-only, so cells cannot be edited
        ' in place and changes happen only through the form opened by Command2.
        DataGrid6.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGrid6.Columns.Count - 1

            DataGrid6.Columns(i).ReadOnly = True
        Next
        DataGrid6.Columns(0).HeaderText = "N.Registrazione"
        DataGrid6.Columns(0).Width = 100

        DataGrid6.Columns(1).HeaderText = "Data Reg."
        DataGrid6.Columns(1).Width = 100

        DataGrid6.Columns(2).HeaderText = "Data Rep."
        DataGrid6.Columns(2).Width = 100

        DataGrid6.Columns(3).HeaderText = "Descrizione movimento"
        DataGrid6.Columns(3).Width = 350

        DataGrid6.Columns(5).Width = 250
        DataGrid6.Columns(5).HeaderText = "Progetto"

        ' IdSede, tipoiva, seziva and IdTransazione are only hidden, not removed.
        ' DataGrid6_DoubleClick still reads idsede and idtransazione by name from the selected
        ' row.
        DataGrid6.Columns(4).Visible = False
        DataGrid6.Columns(6).
        Visible = False
        DataGrid6.Columns(6).
        Visible = False
        DataGrid6.Columns(7).
        Visible = False
        DataGrid6.Columns(8).
        Visible = False
        DataGrid6.Columns(10).
        Visible = False

        ' Importo is shown with grouping and two decimals, right-aligned. For example, under an
        ' en-US culture -1234.5 displays as -1,234.50.
        DataGrid6.Columns(9).DefaultCellStyle.Format = "#,##0.00"
        DataGrid6.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        On Error Resume Next
        ' Nothing is selected after loading. On an empty grid Rows(0) raises an error, which On
        ' Error Resume Next skips.
        DataGrid6.Rows(0).Selected = False

        ' This return keeps the normal path from falling into the error handler below.
        Exit Sub
ErroreCaricamento:
        ' The message shows the error text only. Any rows already bound stay in the grid.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)

    End Sub


    ''' <summary>
    ''' Pressing F12 in the grid brings every row back to the standard 19-pixel height. Other keys
    ''' do nothing.
    ''' </summary>
    Private Sub DataGrid6_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid6.KeyUp

        On Error Resume Next

        If DataGrid6 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = Keys.F12 Then
            ' RowTemplate only shapes rows created afterwards, so rows already in the grid are
            ' resized one by one.
            DataGrid6.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid6.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub

    ''' <summary>
    ''' Remembers the scroll position and current row index in PosStart1 and PosDgv1. It then copies
    ''' the current row's transaction number, site and transaction id into the shared variables that
    ''' Command2_Click reads, and moves focus to Command2.
    ''' </summary>
    Private Sub DataGrid6_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid6.DoubleClick
        On Error Resume Next

        ' When IsNothing.IsNt is True for the row count, the handler returns without touching the
        ' shared values.
        If IsNothing.IsNt(DataGrid6.Rows.Count) Then Exit Sub


        On Error Resume Next

        With DataGrid6
            PosStart1 = .FirstDisplayedScrollingRowIndex
            ' If there is no current row, reading its index raises an error. On Error Resume Next
            ' skips each failing line, so the shared values keep whatever they held before.
            PosDgv1 = .CurrentRow.Index

            If Not IsNothing.IsNt(DataGrid6.Rows.Count) Then

                ' Cells are found by column name, not position, so these reads still work for
                ' hidden columns and after the positional layout changes.
                N_transizioneRipartita = DataGrid6.Rows(.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_PassaggioRipartita = DataGrid6.Rows(.CurrentRow.Index).Cells("idsede").Value
                Id_Transazione = DataGrid6.Rows(.CurrentRow.Index).Cells("idtransazione").Value

                ' Focus moves to Command2 so the user can start the distribution straight away
                ' with the keyboard.
                Command2.Focus()

            End If

        End With

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim LocalForm As String

        ' The site used here always comes from Id_SedeGlobale, replacing any value the
        ' double-click copied from the grid.
        Sede_PassaggioRipartita = Id_SedeGlobale

        ' Without both a transaction number and a site, no form is opened and this form stays
        ' visible.
        If IsNothing.IsNt(N_transizioneRipartita) = True Or IsNothing.IsNt(Sede_PassaggioRipartita) = True Then Exit Sub
        ' Errore is cleared before the chosen form loads. This form is hidden only if Errore is
        ' still False afterwards.
        Errore = False

        If Not IsNothing.IsNt(Id_Transazione) Then
            ' Style 52 is a Yes/No box with an exclamation icon. Yes opens
            ' M_Partitadoppia_Ripartisci and No opens m_Ripartisci. When no transaction id was
            ' picked, the question is skipped and m_Ripartisci opens.
            If MsgBox(S_AskDistrRiga, 52) = MsgBoxResult.No Then
                LocalForm = "m_Ripartisci"
                TreatForms.LoadForm(LocalForm, True)
            Else : LocalForm = "M_Partitadoppia_Ripartisci"
                TreatForms.LoadForm(LocalForm, True)
            End If
        Else
            LocalForm = "m_Ripartisci"
            TreatForms.LoadForm(LocalForm, True)

        End If

        If Errore = False Then
            Me.Hide()
        End If
        ' Errore is cleared again so the next click starts from False, whatever the loaded form
        ' left in it.
        Errore = False

    End Sub


    ''' <summary>
    ''' Sets captions on buttons, labels, options and tab pages according to Id_LinguaClient. Only
    ''' the exact values EN, ES, PO and FR pick a translation. Any other value, including an unset
    ''' one, gets the Italian texts in Case Else. With On Error Resume Next, a failing assignment is
    ''' skipped and the remaining captions are still set.
    ''' </summary>
    Private Sub TraduciFormImportaFEIVA_ACQ()

        On Error Resume Next

        Select Case Id_LinguaClient

            Case Is = "EN"

                Command2.Text = "Expenditures Diversion"
                DCSezionale.Text = "Select"
                Label1.Text = "Field"
                Label10.Text = "Days For Payment"
                Label11.Text = "Days For Payment"
                Label12.Text = "Payment"
                Label13.Text = "Sectional Iva"
                Label14.Text = "Payment"
                Label15.Text = "Branch"
                Label16.Text = "Country"
                Label17.Text = "Distr"
                Label18.Text = "Town"
                Label19.Text = "ZIP Code"
                Label2.Text = "Date"
                Label20.Text = "Kind of Invoice"
                Label21.Text = "Total VAT Foot"
                Label22.Text = "Branch"
                Label23.Text = "TIN Number"
                Label24.Text = "VAT Number"
                Label25.Text = "Vat Details"
                Label26.Text = "IBAN"
                Label27.Text = "Bank Code"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "Inv. Date"
                Label30.Text = "Account Nr."
                Label31.Text = "Total invoice"
                Label32.Text = "Nominee C/C"
                Label33.Text = "Total invoice"
                Label34.Text = "BADGE"
                Label35.Text = "Kind"
                Label36.Text = "Toatl taxable Foot"
                Label37.Text = "Total Taxabel"
                Label38.Text = "Fax"
                Label39.Text = "File Name"
                Label4.Text = "Total invoice"
                Label40.Text = "Address"
                Label41.Text = "Company Name"
                Label42.Text = "Payment Date"
                ' ChrW(160) is a non-breaking space, so "Cassa" and "Ordine P." stay on one line
                ' if the label wraps.
                Label43.Text = "Cassa " & ChrW(160) & "Ordine P."
                Label44.Text = "Withholding Tax"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Project"
                Label7.Text = "Inv. Date"
                Label8.Text = "E-Mail"
                Label9.Text = "Phone"
                Option10.Text = "View: Digit B.Items"
                Option11.Text = "Only B.Items Project A---->Z"
                Option12.Text = "Clear filters"
                TabPage1.Text = "Electronic Invoice"
                TabPage2.Text = "Deb/Creditor"
                TabPage3.Text = "XML"
                TabPage4.Text = "Distribute Expenses on projects"

            Case Is = "ES"

                Command2.Text = "Asignar Filas C/económica"
                DCSezionale.Text = "Selecione"
                Label1.Text = "Rama Adm."
                Label10.Text = "Días límite de pago"
                Label11.Text = "Días límite de pago"
                Label12.Text = "Pago"
                Label13.Text = "Seccional Iva"
                Label14.Text = "Pago"
                Label15.Text = "Rama"
                Label16.Text = "Pays"
                Label17.Text = "Prov"
                Label18.Text = "Ciudad"
                Label19.Text = "C.A.P."
                Label2.Text = "Fecha"
                Label20.Text = "Tipo Factura"
                Label21.Text = "Pé total de IVA"
                Label22.Text = "Rama Principal"
                Label23.Text = "CF / Matr. / Designación"
                Label24.Text = "Número de IVA"
                Label25.Text = "Detalhes do IVA"
                Label26.Text = "IBAN"
                Label27.Text = "ABI"
                Label28.Text = "Cab"
                Label29.Text = "NIC"
                Label3.Text = "Fecha Fact."
                Label30.Text = "C/Corriente"
                Label31.Text = "Factura total"
                Label32.Text = "Nominado C/C"
                Label33.Text = "Factura total"
                Label34.Text = "BADGE"
                Label35.Text = "Tipo"
                Label36.Text = "Pé tributável Toatl"
                Label37.Text = "Detalhe do impon.le"
                Label38.Text = "Fax"
                Label39.Text = "Nome do arquivo"
                Label4.Text = "Factura total"
                Label40.Text = "Dirección"
                Label41.Text = "Nombre De La Empresa"
                Label42.Text = "Fecha de pago"
                Label43.Text = "Cassa Ordine P."
                Label44.Text = "Retención de impuestos"
                Label5.Text = "Deb/Acreedor"
                Label6.Text = "Proyecto"
                Label7.Text = "Fecha Fact."
                Label8.Text = "E-mail"
                Label9.Text = "Teléfono"
                Option10.Text = "Ver: Dígito B.Artículos"
                Option11.Text = "Sólo B. Elementos Proyecto A---->Z"
                Option12.Text = "Limpiar Filtros"
                TabPage1.Text = "Fatura Eletrônica"
                TabPage2.Text = "Deu/Acreedore"
                TabPage3.Text = "XML"
                TabPage4.Text = "Asignar expendido"


            Case Is = "PO"

                Command2.Text = "Distribuir linhas C/econômica"
                DCSezionale.Text = "Seleccionar"
                Label1.Text = "Filial debitado"
                Label10.Text = "Dias do prazo de pagamento"
                Label11.Text = "Dias do prazo de pagamento"
                Label12.Text = "Pago"
                Label13.Text = "Corte Iva"
                Label14.Text = "Pago"
                Label15.Text = "Filial"
                Label16.Text = "Paìs"
                Label17.Text = "Prov"
                Label18.Text = "Cidade"
                Label19.Text = "C.E.P."
                Label2.Text = "Data"
                Label20.Text = "Tipo de Fatura"
                Label21.Text = "Pie IVA total"
                Label22.Text = "Filial Comp."
                Label23.Text = "M/Matrs./ Designação"
                Label24.Text = "IVA"
                Label25.Text = "Detalles del IVA"
                Label26.Text = "IBAN"
                Label27.Text = "Abi"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "Data Fatura"
                Label30.Text = "Banco C/Corrente"
                Label31.Text = "Fatura total"
                Label32.Text = "Nomeado C/C"
                Label33.Text = "Fatura total"
                Label34.Text = "BADGE"
                Label35.Text = "Tipo"
                Label36.Text = "Pie gravable total"
                Label37.Text = "Total emp."
                Label38.Text = "Fax"
                Label39.Text = "Nombre del archivo"
                Label4.Text = "Fatura total"
                Label40.Text = "Endereço"
                Label41.Text = "Nome Da Empresa"
                Label42.Text = "Data De Pagamento"
                Label43.Text = "Cassa Ordine P."
                Label44.Text = "Retido na Fonte"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Projeto"
                Label7.Text = "Data Fatura"
                Label8.Text = "Correo electrónico"
                Label9.Text = "Telefone"
                Option10.Text = "Visualizar: Dígito B.Itens"
                Option11.Text = "Somente B.Items Projeto A---->Z"
                Option12.Text = "Limpar filtros"
                TabPage1.Text = "Factura electrónica"
                TabPage2.Text = "Cre/Devedores"
                TabPage3.Text = "XML"
                TabPage4.Text = "Distribuição As despesas"

            Case Is = "FR"

                Command2.Text = "Répartir les rangs C/économique"
                DCSezionale.Text = "Sélectionner"
                Label1.Text = "Branche Adm"
                Label10.Text = "Jours limites de paiement"
                Label11.Text = "Jours limites de paiement"
                Label12.Text = "Paie"
                Label13.Text = "Coupe Iva"
                Label14.Text = "Paie"
                Label15.Text = "Branche"
                Label16.Text = "Pays"
                Label17.Text = "Prov"
                Label18.Text = "Ville"
                Label19.Text = "CODE P."
                Label2.Text = "Date"
                Label20.Text = "Type facture"
                Label21.Text = "Total TVA Pied"
                Label22.Text = "Branche Compétence"
                Label23.Text = "CF / MATRS. / Désignation"
                Label24.Text = "Code Iva"
                Label25.Text = "Détails de la TVA"
                Label26.Text = "IBAN"
                Label27.Text = "Abi"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "Date F."
                Label30.Text = "C/bancaire"
                Label31.Text = "Total de la facture"
                Label32.Text = "Nominé C/C"
                Label33.Text = "Total de la facture"
                Label34.Text = "BADGE"
                Label35.Text = "Type Anagr."
                Label36.Text = "Pied taxable total"
                Label37.Text = "Détail de imp. Fiscale"
                Label38.Text = "Fax"
                Label39.Text = "Nom de fichier"
                Label4.Text = "Total de la facture"
                Label40.Text = "Adresse"
                Label41.Text = "Nom de l'entreprise"
                Label42.Text = "Date de Paiement"
                Label43.Text = "Cassa Ordine P."
                Label44.Text = "Retenue à la source"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Projet"
                Label7.Text = "Date F."
                Label8.Text = "E-mail"
                Label9.Text = "Téléphone"
                ' The non-breaking spaces keep the colon attached to the words on either side, as
                ' in French spacing.
                Option10.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Option11.Text = "Uniquement le projet B.Items A---->Z"
                Option12.Text = "Effacer les filtres"
                TabPage1.Text = "Facture électronique"
                TabPage2.Text = "Déb/Créanciers"
                TabPage3.Text = "XML"
                TabPage4.Text = "Distribution de les frais"


            ' Italian is the default, used for any language code not matched above.
            Case Else


                Command2.Text = "Ripartisci Righe C/economici"
                DCSezionale.Text = "Seleziona"
                Label1.Text = "Sede Amministrativa"
                Label10.Text = "Giorni Scadenza Pagamento"
                Label11.Text = "Giorni Scadenza Pagamento"
                Label12.Text = "Pagamento"
                Label13.Text = "Sezionale Iva"
                Label14.Text = "Pagamento"
                Label15.Text = "Sede"
                Label16.Text = "Stato"
                Label17.Text = "Prov"
                Label18.Text = "Città"
                Label19.Text = "C.A.P."
                Label2.Text = "Data"
                Label20.Text = "Tipo Fattura"
                Label21.Text = "Totale IVA Piede"
                Label22.Text = "Sede Competenza"
                Label23.Text = "CF/Matr./Sigla"
                Label24.Text = "Partita IVA"
                Label25.Text = "Tot. Iva Dettaglio"
                Label26.Text = "IBAN"
                Label27.Text = "Abi"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "Data Fattura"
                Label30.Text = "C/Corrente"
                Label31.Text = "Totale Fattura"
                Label32.Text = "Intestatario C/C"
                Label33.Text = "Totale Fattura"
                Label34.Text = "BADGE"
                Label35.Text = "Tipo Anagr."
                Label36.Text = "Totale Imp.Piede"
                Label37.Text = "Tot.Imp Dettaglio"
                Label38.Text = "Fax"
                Label39.Text = "Nome File"
                Label4.Text = "Totale Fattura"
                Label40.Text = "Indirizzo"
                Label41.Text = "Nome Società"
                Label42.Text = "Data pagamento"
                Label43.Text = "Cassa " & ChrW(160) & "Ordine P."
                Label44.Text = "Ritenuta Fiscale"
                Label5.Text = "Fornitore"
                Label6.Text = "Progetto"
                Label7.Text = "Data Fattura"
                Label8.Text = "Ind. E_Mail"
                Label9.Text = "Telefono"
                Option10.Text = "Visualizza: Digit B.Items"
                Option11.Text = "Solo B.Items Progetto A---->Z"
                Option12.Text = "Elimina Filtri"
                TabPage1.Text = "Fattura Elettronica"
                TabPage2.Text = "Anagrafica"
                TabPage3.Text = "XML"
                TabPage4.Text = "Ripartizione spese"


        End Select

    End Sub

End Class
