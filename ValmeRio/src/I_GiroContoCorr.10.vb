' Part of a form class that saves the debit line of a transfer between projects and sets the
' form's captions for the client language. Salva_RigaDebito checks the transaction number and then
' fills one row of a work table named after the machine. It takes values from the form's text
' boxes and check box, and from form-level C_ values set elsewhere. It uses the shared recordset
' rrcd1, the connection cn and the shared NomeTabella, sql and Sede_Passaggio fields, so it leaves
' rrcd1 closed for the next caller. TraduciFormI_GirocontoCorr only assigns caption texts,
' including a default description.
Partial Friend Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form


    Private Sub Salva_RigaDebito()

        ' When IsNt reports the transaction number as not set, the method returns without touching
        ' the database.
        If IsNt(Numerotransazione_S.Text) Then Exit Sub
        Dim numeroTransazione As Long
        ' Text that is not a whole number, such as "12a", also ends the method quietly. Only the
        ' parsed Long is put into the query text.
        If Not Long.TryParse(Numerotransazione_S.Text, numeroTransazione) Then Exit Sub
        ' If no site has been passed to the form, the global site id is used and kept in
        ' Sede_Passaggio for later calls.
        If IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If


        ' Each machine has its own work table, because the name is built from NomePc after
        ' Controlla_stringa processes it.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)


        ' The row key is the transaction number plus the site. The invariant culture writes 1234
        ' as "1234", with no group separator that would break the SQL.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & numeroTransazione.ToString(System.Globalization.CultureInfo.InvariantCulture) & " and idsede = " & Sede_Passaggio

        ' A keyset cursor with optimistic locking lets the same recordset add or edit the row and
        ' write it back at Update.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Try
        With rrcd1
            ' With no matching row, a new one is started and given its key fields. Otherwise the
            ' existing row for that number and site is overwritten, so saving twice does not
            ' duplicate it.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text

                .Fields("idsede").Value = Sede_Passaggio
            End If

            .Fields("idsedeamm").Value = C_SedeAmmDebito
            .Fields("NumeroTransazioneTemp").Value = ""
            ' The single date text box feeds all three date fields.
            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoDebito
            .Fields("idContatto").Value = 0

            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_Valuta
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The amounts start on the withdrawal side, taken as text from the currency and euro
            ' boxes and converted by the fields.
            .Fields("importoprelievi").Value = V_Valuta.Text
            .Fields("europrelievi").Value = V_Euro.Text

            ' A negative amount moves both values to the deposit side with the sign flipped. For
            ' example, -50 in currency and -45 in euro become deposits of 50 and 45, and both
            ' withdrawals become 0.
            If .Fields("importoprelievi").Value < 0 Or .Fields("europrelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("importoprelievi").Value = 0
                .Fields("europrelievi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""

            .Fields("idprogetto").Value = C_progetto_Debito
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0
            ' definito stays 0 unless Check3 is checked.
            If Check3.CheckState = CheckState.Checked Then .Fields("definito").Value = True
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("idprogettoadmin").Value = 0
            ' The same debit project goes into both the project and the reporting project fields.
            .Fields("idProgettoRendiconto").Value = C_progetto_Debito

            .Fields("idcontocp").Value = C_ContoAppoggio
            ' IdGruppo is computed from the account value just stored in idconto, so this must
            ' come after the idconto assignment above.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito

            .Update()
            .Close()
        End With
        Finally
            ' Finally also runs after the normal Close, so the state check avoids closing twice.
            ' After an error during editing, the pending add or edit is cancelled before closing,
            ' so rrcd1 is free for its next Open.
            If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
        End Try
    End Sub


    Private Sub TraduciFormI_GirocontoCorr()
        ' If an assignment fails, execution skips to the next line, so the remaining captions are
        ' still set.
        On Error Resume Next
        ' Only the codes EN, ES, PO and FR have their own branches. Any other value, including an
        ' empty one, falls to the Italian texts in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                ' Descrizione is the same text box that Salva_RigaDebito stores as Description, so
                ' running this method replaces what the user typed with the default word for the
                ' language.
                Descrizione.Text = "Diversion"
                Frame7.Text = "Credit"
                Label1.Text = "Date"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Deb/Creditor"
                Label14.Text = "Debit"
                Label16.Text = "Project"
                Label2.Text = "Project"
                Label21.Text = "Diversion Between Projects - Correction"
                Label22.Text = "Branch"
                Label24.Text = "Only B.Items Project A---->Z"
                Label25.Text = "Credit"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Deb/Creditor"
                Label28.Text = "Clear filters"
                Label29.Text = "Fixed exchange"
                Label3.Text = "Branch"
                Label30.Text = "Diversion Account"
                Label31.Text = "View: Digit B.Items"
                Label32.Text = "Only B.Items Project A---->Z"
                Label4.Text = "Currency"
                Label5.Text = "Description"
                Label6.Text = "Amount Curr"
                Label7.Text = "View: Digit B.Items"
                Label8.Text = "Euro"
                Label9.Text = "Clear filters"

            Case "ES"
                Descrizione.Text = "Desvio"
                Frame7.Text = "Haber"
                Label1.Text = "Fecha"
                Label10.Text = "Oficina cargado"
                Label11.Text = "Oficina cargado"
                Label12.Text = "Deb/Acreedor"
                Label14.Text = "Débito"
                Label16.Text = "Proyecto"
                Label2.Text = "Proyecto"
                Label21.Text = "Cuenta Giro Entre Proyectos - Corrección"
                Label22.Text = "Rama"
                Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label25.Text = "Haber"
                Label26.Text = "Rkd Nº."
                Label27.Text = "Deb/Acreedor"
                Label28.Text = "Limpiar Filtros"
                Label29.Text = "Cambio fijo"
                Label3.Text = "Rama"
                Label30.Text = "Cuenta Diversion"
                Label31.Text = "Ver: Dígito B.Artículos"
                Label32.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label4.Text = "Moneda"
                Label5.Text = "Descripción"
                Label6.Text = "Monto Curr"
                Label7.Text = "Ver: Dígito B.Artículos"
                Label8.Text = "Euro"
                Label9.Text = "Limpiar Filtros"

            Case "PO"
                Descrizione.Text = "Desviación"
                Frame7.Text = "Have"
                Label1.Text = "Data"
                Label10.Text = "Filial debitado"
                Label11.Text = "Filial debitado"
                Label12.Text = "Cre/Devedores"
                Label14.Text = "Débito"
                Label16.Text = "Projeto"
                Label2.Text = "Projeto"
                Label21.Text = "Conta Giro entre projetos - Correcção"
                Label22.Text = "Filial"
                Label24.Text = "Somente B.Items Projeto A---->Z"
                Label25.Text = "Have"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Cre/Devedores"
                Label28.Text = "Limpar filtros"
                Label29.Text = "Câmbios fixo"
                Label3.Text = "Filial"
                Label30.Text = "Conta Diversion"
                Label31.Text = "Visualizar: Dígito B.Itens"
                Label32.Text = "Somente B.Items Projeto A---->Z"
                Label4.Text = "Moeda"
                Label5.Text = "Descrição"
                Label6.Text = "Montante Curr"
                Label7.Text = "Visualizar: Dígito B.Itens"
                Label8.Text = "Euro"
                Label9.Text = "Limpar filtros"

            Case "FR"
                Descrizione.Text = "Dérivation"
                Frame7.Text = "Crédit"
                Label1.Text = "Date"
                Label10.Text = "Branche débité"
                Label11.Text = "Branche débité"
                Label12.Text = "Déb/Créancier"
                Label14.Text = "Donner"
                Label16.Text = "Projet"
                Label2.Text = "Projet"
                Label21.Text = "Détournement Entre Projets - Correction"
                Label22.Text = "Branche"
                Label24.Text = "Uniquement le projet B.Items A---->Z"
                Label25.Text = "Crédit"
                Label26.Text = "Numéro de série"
                Label27.Text = "Déb/Créancier"
                Label28.Text = "Effacer les filtres"
                Label29.Text = "Changer fixe"
                Label3.Text = "Branche"
                Label30.Text = "Compte Diversion"
                ' ChrW(160) is a non-breaking space, so "Vue" and the colon stay together on one
                ' line in the French layout.
                Label31.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label32.Text = "Uniquement le projet B.Items A---->Z"
                Label4.Text = "Devise"
                Label5.Text = "Description"
                Label6.Text = "Montant Curr"
                Label7.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label8.Text = "Euro"
                Label9.Text = "Effacer les filtres"

            ' These Italian strings are the fallback for every language code not listed above.
            Case Else
                Descrizione.Text = "G/Conto"
                Frame7.Text = "Avere"
                Label1.Text = "Data"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Fornitore"
                Label14.Text = "Dare"
                Label16.Text = "Progetto"
                Label2.Text = "Progetto"
                Label21.Text = "Giro Conto Tra Progetti - Correzione"
                Label22.Text = "Sede"
                Label24.Text = "Solo B.Items Progetto A---->Z"
                Label25.Text = "Avere"
                Label26.Text = "Rkd Nr."
                Label27.Text = "Fornitore"
                Label28.Text = "Elimina Filtri"
                Label29.Text = "Cambio Fisso"
                Label3.Text = "Sede"
                Label30.Text = "Conto Appoggio"
                Label31.Text = "Visualizza: Digit B.Items"
                Label32.Text = "Solo B.Items Progetto A---->Z"
                Label4.Text = "Valuta"
                Label5.Text = "Descrizione"
                Label6.Text = "Imp. Valuta"
                Label7.Text = "Visualizza: Digit B.Items"
                Label8.Text = "Euro"
                Label9.Text = "Elimina Filtri"
        End Select



    End Sub

End Class
