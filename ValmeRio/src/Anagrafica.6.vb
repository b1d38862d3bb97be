' Drives part of the Anagrafica form: the record-type combo, the contact grid, the save and
' new-reference buttons, the label translations and the function combo. CaricaTipoAnagr fills
' DataTipoAnagr and shows the description of the current C_tipo_contatto. The Enter, KeyPress and
' Leave handlers of that combo then redisplay it, colour it from the partitadoppia table and may
' assign a badge. The handlers share form-level state with the rest of the class: the sql and
' TblInput strings, the rrcd1 recordset on connection cn, C_tipo_contatto, Id_Fornitore, Errore
' and the grid position in PosStart1 and PosDgv1.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Class Anagrafica
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses one of three queries on tipoanagrafica from the IsLd flags and loads the result into
    ''' DataTipoAnagr. The checks are nested, so the first flag that is true decides the query. The
    ''' first two flags give the same list of ids 3, 4, 5 and 7. The next two cases give id 7 only,
    ''' and with no flag set the whole table is listed, always ordered by tipoanagrafe.
    ''' </summary>
    Private Sub CaricaTipoAnagr()
        sql = "SELECT IdTipoAnagrafica,tipoanagrafe" _
            & " from tipoanagrafica " _
            & " order by tipoanagrafe"



        ' This default query is overwritten in every branch below, including the last Else, so it
        ' never reaches CaricaCB.
        If IsLd("gestionebustepagadipendenti") = True Then
            sql = "SELECT IdTipoAnagrafica,tipoanagrafe" _
            & " from tipoanagrafica "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " IdTipoAnagrafica = " & 3 & " "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = " & 4 & "  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = " & 5 & "  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = " & 7 & " "
            sql = sql & vbCrLf & " order by tipoanagrafe"

        Else
            If IsLd("gestionebustepagadipendentiinserimento") = True Then
                sql = "SELECT IdTipoAnagrafica,tipoanagrafe" _
       & " from tipoanagrafica "
                sql = sql & vbCrLf & " Where "
                sql = sql & vbCrLf & " IdTipoAnagrafica = " & 3 & " "
                sql = sql & vbCrLf & " Or IdTipoAnagrafica = " & 4 & "  "
                sql = sql & vbCrLf & " Or IdTipoAnagrafica = " & 5 & "  "
                sql = sql & vbCrLf & " Or IdTipoAnagrafica = " & 7 & " "
                sql = sql & vbCrLf & " order by tipoanagrafe"
            Else
                ' From here on, only id 7 is listed, for this single flag or for the pair checked
                ' next.
                If IsLd("GestioneBustePagaLocoCorrezione") = True Then
                    sql = "SELECT IdTipoAnagrafica,tipoanagrafe" _
           & " from tipoanagrafica "
                    sql = sql & vbCrLf & " Where "

                    sql = sql & vbCrLf & " IdTipoAnagrafica = " & 7 & " "
                    sql = sql & vbCrLf & " order by tipoanagrafe"
                Else

                    ' Both flags must be true. With VB And, both IsLd calls run even when the
                    ' first is false; one true flag alone falls through to the full list.
                    If IsLd("gestionebustepagafattureloco") = True And IsLd("GestioneBustePagaLoco") = True Then
                        sql = "SELECT IdTipoAnagrafica,tipoanagrafe" _
           & " from tipoanagrafica "
                        sql = sql & vbCrLf & " Where "

                        sql = sql & vbCrLf & " IdTipoAnagrafica = " & 7 & " "
                        sql = sql & vbCrLf & " order by tipoanagrafe"
                    Else
                        sql = "SELECT IdTipoAnagrafica,tipoanagrafe" _
           & " from tipoanagrafica "
                        sql = sql & vbCrLf & " order by tipoanagrafe"
                    End If
                End If
            End If
        End If
        ' The combo shows the TipoAnagrafe column and keeps IdTipoAnagrafica as the value of each
        ' item.
        CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        ' A null type becomes 0, so CaricaValore always gets a numeric key. The text shown for 0
        ' depends on whether tipoanagrafica has such an id.
        If IsNt(C_tipo_contatto) = True Then
            C_tipo_contatto = 0
        End If
        DataTipoAnagr.Text() = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
    End Sub

    ''' <summary>
    ''' On entry, the combo text is reset to the stored type. When a supplier id is set, the combo
    ''' is coloured by whether partitadoppia already has rows for that contact.
    ''' </summary>
    Private Sub DataTipoAnagr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTipoAnagr.Enter
        DataTipoAnagr.Text() = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
        If IsNt(Id_Fornitore) = False Then
            ' The id is concatenated straight into the SQL text, so Id_Fornitore must hold a
            ' numeric value for the query to parse.
            TblInput = "select * from partitadoppia where idcontatto = " & Id_Fornitore & ""
            ' rrcd1 is shared by the form; both branches close it, so it can be opened again on
            ' the next Enter.
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = False Then
                ' ColorTranslator.FromOle reads the hex value as an OLE (BGR) colour. When rows
                ' exist, focus also jumps on to DataChiusura, so the user skips past the type
                ' combo.
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFC0)
                DataChiusura.Focus()
                rrcd1.Close()
            Else
                DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
                rrcd1.Close()
            End If
        End If
        ' Selecting the whole text lets the next keystroke replace it instead of appending to it.
        DataTipoAnagr.SelectionStart() = 0
        DataTipoAnagr.SelectionLength() = Len(DataTipoAnagr.Text)
    End Sub

    Private Sub DataTipoAnagr_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataTipoAnagr.KeyPress
        ' Character 13 is Enter and 9 is Tab. Either one puts the stored type's text back and
        ' moves on to DataChiusura, but only when a type is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_tipo_contatto) = False Then
                DataTipoAnagr.Text() = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
                DataChiusura.Focus()
            End If
        End If
    End Sub

    Private Sub DataTipoAnagr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTipoAnagr.Leave
        ' A badge is generated only when type and branch are both set and either the supplier id
        ' is empty (a record not yet saved) or Badge is blank. VB And/Or evaluate every IsNt call.
        ' C_Sede is only tested; Id_SedeGlobale is what is passed.
        If IsNt(C_tipo_contatto) = False And IsNt(C_Sede) = False And (IsNt(Id_Fornitore) = True Or IsNt(Badge.Text)) Then
            Badge.Text = F_NewBadgeTemp(C_tipo_contatto, Id_SedeGlobale)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a row loads that contact into the edit fields and puts the cursor in
    ''' Cognome.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        ' From here on, errors are skipped. If CurrentRow is Nothing, PosDgv1 keeps its old value
        ' and Visualizza_contatto still runs.
        On Error Resume Next
        ' The scroll position and the current row index are stored in form-level fields before
        ' Visualizza_contatto is called.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        Visualizza_contatto()
        Cognome.Focus()
    End Sub
    ''' <summary>
    ''' Saving needs a company name; with Nomesocietà empty, nothing is written.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNt(Nomesocietà.Text) Then Exit Sub
        ' Errore is cleared first, so after the calls it reflects only this save.
        Errore = False

        ' The order is the company record, then the contact, then the resize.
        Salvataggio()
        Salvataggio_contatto()
        Ridimensiona()

        ' The contact fields are cleared only on success, so after a failure the user's input
        ' stays on screen to be corrected.
        If Errore = False Then
            Azzera_contatto()
        End If
        Nome.Focus()
    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click

        ' Clearing C_idfunzione before Azzera_contatto makes the next save of the contact start
        ' without a function id.
        C_idfunzione = 0
        Azzera_contatto()
        Nome.Focus()
    End Sub


    ''' <summary>
    ''' Sets the captions of the form's buttons, frame and labels for the client language in
    ''' Id_LinguaClient. Each Case assigns the same set of controls, so switching language leaves no
    ''' caption from another language behind.
    ''' </summary>
    Private Sub TraduciFormAnagrafica()
        ' With Resume Next, a failed assignment is skipped and the remaining captions are still
        ' set.
        On Error Resume Next

        ' EN, ES, PO and FR have their own texts; any other code, empty included, gets the Case
        ' Else captions.
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "SAVE"

                Command1.Text = "New Reference"
                Command10.Text = "DUPLICATE"
                Command2.Text = "New contact"
                Command3.Text = "Delete Reference"
                Command5.Text = "Delete"
                Command8.Text = "Birth"
                Command9.Text = "SAVE"

                Frame2.Text = "Direct Contact"
                Label1.Text = "Company Name"
                Label10.Text = "Terms of Payment"
                Label11.Text = "Closure Date"
                Label12.Text = "Notes"
                Label13.Text = "Name"
                Label14.Text = "Phone"
                Label15.Text = "E-mail"
                Label16.Text = "Notes"
                Label17.Text = "Last name"
                Label18.Text = "Function"
                Label19.Text = "Fax"
                Label2.Text = "Address"
                Label20.Text = "Mobile Phone"
                Label21.Text = "Personal information management"
                Label22.Text = "Branch"
                Label23.Text = "TIN Number"
                Label24.Text = "VAT Number"
                Label25.Text = "Ledger Account Sub Account"
                Label26.Text = "IBAN"
                Label27.Text = "Bank Code"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "ZIP Code"
                Label30.Text = "Account Nr."
                Label31.Text = "SWIFT"
                Label32.Text = "Nominee C/C"
                Label33.Text = "Bank"
                Label34.Text = "BADGE"
                Label35.Text = "Kind"
                Label4.Text = "Town"
                Label5.Text = "Distr"
                Label6.Text = "Country"
                Label7.Text = "Phone"
                Label8.Text = "Fax number"
                Label9.Text = "E-Mail"
            Case "ES"
                Button1.Text = "SALVAR"

                Command1.Text = "Nueva referencia"
                Command10.Text = "Doblar"
                Command2.Text = "Nuevo contacto"
                Command3.Text = "Eliminar referencia"
                Command5.Text = "Borrar"
                Command8.Text = "Nacimiento"
                Command9.Text = "SALVAR"

                Frame2.Text = "Deu/Acreedore"
                Label1.Text = "Nombre De La Empresa"
                Label10.Text = "Forma de pago"
                Label11.Text = "Fecha de cierre"
                Label12.Text = "Notas"
                Label13.Text = "Nombre"
                Label14.Text = "Teléfono"
                Label15.Text = "E-mail"
                Label16.Text = "Notas"
                Label17.Text = "Apellido"
                Label18.Text = "Función"
                Label19.Text = "Fax"
                Label2.Text = "Dirección"
                Label20.Text = "Tel. Celular"
                Label21.Text = "Gestión de información personal"
                Label22.Text = "Rama"
                Label23.Text = "CF / Matr. / Designación"
                Label24.Text = "Número de IVA"
                Label25.Text = "Maestro, Cuenta, Subcuenta"
                Label26.Text = "IBAN"
                Label27.Text = "ABI"
                Label28.Text = "Cab"
                Label29.Text = "NIC"
                Label3.Text = "C.A.P."
                Label30.Text = "C/Corriente"
                Label31.Text = "SWIFT"
                Label32.Text = "Nominado C/C"
                Label33.Text = "Banco"
                Label34.Text = "BADGE"
                Label35.Text = "Tipo"
                Label4.Text = "Ciudad"
                Label5.Text = "Prov"
                Label6.Text = "Pays"
                Label7.Text = "Teléfono"
                Label8.Text = "Número de fax"
                Label9.Text = "E-mail"
            Case "PO"
                Button1.Text = "SALVAR"

                Command1.Text = "Nova Referência"
                Command10.Text = "DUPLICATE"
                Command2.Text = "Novo contato"
                Command3.Text = "Excluir referência"
                Command5.Text = "Excluir"
                Command8.Text = "Nascimento"
                Command9.Text = "SALVAR"

                Frame2.Text = "Cre/Devedores"
                Label1.Text = "Nome Da Empresa"
                Label10.Text = "Forma de Pagamento"
                Label11.Text = "Data de cierre"
                Label12.Text = "Notas"
                Label13.Text = "Nome"
                Label14.Text = "Telefone"
                Label15.Text = "O email"
                Label16.Text = "Notas"
                Label17.Text = "Sobrenome"
                Label18.Text = "Função"
                Label19.Text = "Fax"
                Label2.Text = "Endereço"
                Label20.Text = "Tel. Celular"
                Label21.Text = "Gestão de informação pessoal"
                Label22.Text = "Filial"
                Label23.Text = "M/Matrs./ Designação"
                Label24.Text = "IVA"
                Label25.Text = "Mestre, conta, subconta"
                Label26.Text = "IBAN"
                Label27.Text = "Abi"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "C.E.P."
                Label30.Text = "Banco C/Corrente"
                Label31.Text = "SWIFT"
                Label32.Text = "Nomeado C/C"
                Label33.Text = "Banco"
                Label34.Text = "BADGE"
                Label35.Text = "Tipo"
                Label4.Text = "Cidade"
                Label5.Text = "Prov"
                Label6.Text = "Paìs"
                Label7.Text = "Telefone"
                Label8.Text = "Número de fax"
                Label9.Text = "Correo electrónico"
            Case "FR"
                Button1.Text = "SAVE"

                Command1.Text = "Nouvelle référence"
                Command10.Text = "DOUBLE"
                Command2.Text = "Nouveau contact"
                Command3.Text = "Supprimer la référence"
                Command5.Text = "Effacer"
                Command8.Text = "Naissance"
                Command9.Text = "SAVE"

                Frame2.Text = "Déb/Créanciers"
                Label1.Text = "Nom de l'entreprise"
                Label10.Text = "Modes de paie"
                Label11.Text = "Date de fermeture"
                Label12.Text = "Remarques"
                Label13.Text = "Nom"
                Label14.Text = "Téléphone"
                Label15.Text = "Email"
                Label16.Text = "Remarques"
                Label17.Text = "Nom de Famille"
                Label18.Text = "Fonction"
                Label19.Text = "Fax"
                Label2.Text = "Adresse"
                Label20.Text = "Tél. Cellulaire"
                Label21.Text = "Gestion des informations personnelles"
                Label22.Text = "Branche"
                Label23.Text = "CF / MATRS. / Désignation"
                Label24.Text = "Code Iva"
                Label25.Text = "Maître, compte, sous-compte"
                Label26.Text = "IBAN"
                Label27.Text = "Abi"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "CODE P."
                Label30.Text = "C/bancaire"
                Label31.Text = "SWIFT"
                Label32.Text = "Nominé C/C"
                Label33.Text = "Banque"
                Label34.Text = "BADGE"
                Label35.Text = "Type Anagr."
                Label4.Text = "Ville"
                Label5.Text = "Prov"
                Label6.Text = "Pays"
                Label7.Text = "Téléphone"
                Label8.Text = "Numéro de fax"
                Label9.Text = "E-mail"
            ' Default captions, used for every code not listed above. Label34 reads Matricola
            ' here, while the other languages show BADGE.
            Case Else
                Button1.Text = "SALVA"

                Command1.Text = "Nuovo Riferimento"
                Command10.Text = "DUPLICA"
                Command2.Text = "Nuovo Contatto"
                Command3.Text = "Elimina Riferimento"
                Command5.Text = "Elimina"
                Command8.Text = "Nascita"
                Command9.Text = "SALVA"

                Frame2.Text = "Contatti"
                Label1.Text = "Nome società"
                Label10.Text = "Modalità Pagamento"
                Label11.Text = "Data Chiusura"
                Label12.Text = "Note"
                Label13.Text = "Nome"
                Label14.Text = "Telefono"
                Label15.Text = "E-mail"
                Label16.Text = "Note"
                Label17.Text = "Cognome"
                Label18.Text = "Funzione"
                Label19.Text = "Fax"
                Label2.Text = "Indirizzo"
                Label20.Text = "Tel. cellulare"
                Label21.Text = "Gestione anagrafica"
                Label22.Text = "Sede"
                Label23.Text = "CF/Matr./Sigla"
                Label24.Text = "Partita IVA"
                Label25.Text = "Mastro - Conto - SottocontoConto"
                Label26.Text = "IBAN"
                Label27.Text = "Abi"
                Label28.Text = "Cab"
                Label29.Text = "CIN"
                Label3.Text = "C.A.P."
                Label30.Text = "C/Corrente"
                Label31.Text = "SWIFT"
                Label32.Text = "Intestatario C/C"
                Label33.Text = "Banca"
                Label34.Text = "Matricola"
                Label35.Text = "Tipo Anagr."
                Label4.Text = "Città"
                Label5.Text = "Prov"
                Label6.Text = "Stato"
                Label7.Text = "Telefono"
                Label8.Text = "Numero fax"
                Label9.Text = "Ind. E_Mail"
        End Select
    End Sub

    ''' <summary>
    ''' Clicking a column header changes the template used for grid rows. Rows built afterwards are
    ''' 19 pixels high and read-only.
    ''' </summary>
    Private Sub DataGrid1_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.ColumnHeaderMouseClick
        ' ReadOnly is turned off around the height change and turned on again at the end, so the
        ' template always ends up read-only.
        DataGrid1.RowTemplate.ReadOnly = False
        DataGrid1.RowTemplate.Height = 19

        DataGrid1.RowTemplate.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Copies the chosen function into C_funzione and moves on to the office phone field.
    ''' </summary>
    Private Sub DataCombo5_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo5.SelectionChangeCommitted
        ' A commit with no selected value leaves C_funzione unchanged.
        If DataCombo5.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The displayed text is stored, not SelectedValue, so C_funzione holds the function name
        ' rather than its key.
        C_funzione = DataCombo5.Text
        C_telefono_ufficio.Focus()
    End Sub

    Private Sub DataCombo5_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo5.KeyUp
        ' F3 without Shift opens frm_funzione through LoadForm and hides this form. Under Option
        ' Strict Off, the Boolean Shift compared with 0 is true only when Shift is not held.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            ' The AppStarting cursor shows while the other form loads, and the cursor goes back to
            ' Default once this form is hidden.
            Me.Cursor = Cursors.AppStarting
            LoadForm("frm_funzione", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Enter in the function combo moves focus to the office phone field without storing the text
    ''' typed. Only SelectionChangeCommitted updates C_funzione.
    ''' </summary>
    Private Sub DataCombo5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo5.KeyPress
        If Asc(e.KeyChar) = 13 Then
            C_telefono_ufficio.Focus()
        End If
    End Sub
End Class
