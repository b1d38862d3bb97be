' Edits one contact in the contatti table: a Yes/No-confirmed delete, a save that inserts or
' updates through an ADODB recordset, and combo handlers that turn a picked comune, branch or
' state into stored ids and dependent text. Id_Fornitore is the shared key. When it is empty the
' form starts cleared and the save inserts a row, and the insert then writes the new key back into
' Id_Fornitore. When it holds an id, that row is shown and updated. C_Id, C_Sede and C_Stato carry
' the combo choices from the handlers to the save, and Frame2 stays disabled for a new contact
' until a save succeeds.
Partial Friend Class Anagrafica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the form, then inserts or updates the contatti row and removes the badge text from
    ''' the stored name. When the save succeeds it closes the form. In the insert path every error
    ''' from AddNew to Update goes to ErroreSalvataggio. In the update path only an error in Update
    ''' goes there. The handler undoes the pending edit, reports the error and leaves the form open.
    ''' </summary>
    Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click


        ' Errore is shared, so it is cleared first; otherwise a failure from an earlier attempt
        ' would block this one.
        Errore = False

        ' A branch id of 0 and a contact type of 0 both count as not chosen, as does an empty
        ' company name.
        If C_Sede = 0 Then Errore = True
        If IsNt(Nomesocietà) Then Errore = True
        If C_tipo_contatto = 0 Then Errore = True

        ' A missing name, branch or contact type stops the save here and puts focus back on the
        ' name.
        If Errore And IsNt(Nomesocietà) Then
            Nomesocietà.Focus()
            Exit Sub
        Else
            If Not IsNt(Nomesocietà) Then
                If Errore = True Then
                    Nomesocietà.Focus()
                    Exit Sub
                End If
            End If

        End If

        ' Empty Id_Fornitore means a new row. Otherwise the row with that id is edited in place.
        If IsNt(Id_Fornitore) Then
            'è un nuovo contatto
            rrcd1.Open("Select * from contatti", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error GoTo ErroreSalvataggio
            rrcd1.AddNew()
            ' The new key comes from Id_NuovoContatto and is read back into Id_Fornitore. The
            ' badge statement below and the error handler then work with this id.
            rrcd1.Fields.Item("idcontatto").Value = Id_NuovoContatto()
            Id_Fornitore = rrcd1.Fields.Item("idContatto").Value
            ' Mid with start 1 and length 50 cuts a 60-character name to its first 50 characters
            ' and leaves shorter names whole.
            rrcd1.Fields.Item("nomesocietà").Value = Mid(Nomesocietà.Text, 1, 50)

            ' Optional text fields left empty are not assigned on insert. The badge, state,
            ' payment, group and banking fields instead get an explicit 0 or empty string.
            If Not IsNt(Indirizzo.Text) Then rrcd1.Fields.Item("Indirizzo").Value = Indirizzo.Text
            If Not IsNt(Badge.Text) Then rrcd1.Fields.Item("badge").Value = Badge.Text Else rrcd1.Fields.Item("badge").Value = ""

            If Not IsNt(DataCombo1.Text) Then rrcd1.Fields.Item("città").Value = DataCombo1.Text
            If Not IsNt(statooprovincia.Text) Then rrcd1.Fields.Item("statooprovincia").Value = statooprovincia.Text
            If Not IsNt(Cap.Text) Then rrcd1.Fields.Item("cap").Value = Cap.Text

            If Not IsNt(C_Stato) Then rrcd1.Fields.Item("IdStato").Value = C_Stato Else rrcd1.Fields.Item("IdStato").Value = 0

            If Not IsNt(telefonoufficio.Text) Then rrcd1.Fields.Item("telefonoufficio").Value = telefonoufficio.Text
            If Not IsNt(Numerofax.Text) Then rrcd1.Fields.Item("numerofax").Value = Numerofax.Text
            If Not IsNt(Indirizzopostaelettronica.Text) Then rrcd1.Fields.Item("indirizzopostaelettronica").Value =
              Indirizzopostaelettronica.Text

            If Not IsNt(C_Pagamento) Then rrcd1.Fields.Item("IDPagamento").Value = C_Pagamento Else rrcd1.Fields.Item("IDPagamento").Value = 0
            If Not IsNt(C_IdGruppo) Then rrcd1.Fields.Item("IdGruppo").Value = C_IdGruppo Else rrcd1.Fields.Item("IdGruppo").Value = 0

            If Not IsNt(C_primo_contatto) Then rrcd1.Fields.Item("ChiamatoDa").Value = C_primo_contatto
            If Not IsNt(C_tipo_contatto) Then rrcd1.Fields.Item("idtipoanagrafica").Value = C_tipo_contatto
            If Not IsNt(Note_contatto.Text) Then rrcd1.Fields.Item("Note").Value = Note_contatto.Text
            If Not IsNt(C_Sede) Then rrcd1.Fields.Item("idsede").Value = C_Sede

            If Not IsNt(Codice_fiscale.Text) Then rrcd1.Fields.Item("Codicefiscale").Value = Codice_fiscale.Text
            If Not IsNt(p_iva.Text) Then rrcd1.Fields.Item("PartitaIva").Value = p_iva.Text

            If Not IsNt(C_Pagamento) Then rrcd1.Fields.Item("IDPagamento").Value = C_Pagamento
            If Not IsNt(C_Pagamento) Then rrcd1.Fields.Item("IDPagamento").Value = C_Pagamento

            If Not IsNt(C_IdGruppo) Then rrcd1.Fields.Item("IdGruppo").Value = C_IdGruppo
            If Not IsNt(Cab.Text) Then rrcd1.Fields.Item("Cab").Value = Cab.Text Else rrcd1.Fields.Item("Cab").Value = 0
            If Not IsNt(Abi.Text) Then rrcd1.Fields.Item("Abi").Value = Abi.Text Else rrcd1.Fields.Item("Abi").Value = 0
            If Not IsNt(Cin.Text) Then rrcd1.Fields.Item("Cin").Value = Cin.Text Else rrcd1.Fields.Item("Cin").Value = ""
            If Not IsNt(IBAN.Text) Then rrcd1.Fields.Item("IBAN").Value = IBAN.Text Else rrcd1.Fields.Item("IBAN").Value = ""
            If Not IsNt(BIC.Text) Then rrcd1.Fields.Item("BIC").Value = BIC.Text Else rrcd1.Fields.Item("BIC").Value = ""
            If Not IsNt(C_Corrente.Text) Then rrcd1.Fields.Item("ccorrente").Value = C_Corrente.Text Else rrcd1.Fields.Item("ccorrente").Value = ""

            rrcd1.Update()
            Close_rrcd()

            ' Exiting here skips the badge statement and Me.Close, so the form stays open after
            ' the warning.
            If IsNt(Id_Fornitore) Then
                MsgBox(S_NonCompleto())
                Exit Sub
            End If

        Else
            rrcd1.Open("Select * from contatti Where idContatto = " & Id_Fornitore, cn,
                 ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' MoveFirst puts the cursor on the row matching Id_Fornitore before its fields are
            ' overwritten.
            rrcd1.MoveFirst()
            rrcd1.Fields.Item("nomesocietà").Value = Nomesocietà.Text

            ' Optional text fields left empty keep their stored values instead of being cleared.
            If Not IsNt(Indirizzo.Text) Then rrcd1.Fields.Item("Indirizzo").Value = Indirizzo.Text

            If Not IsNt(DataCombo1.Text) Then rrcd1.Fields.Item("città").Value = DataCombo1.Text
            If Not IsNt(statooprovincia.Text) Then rrcd1.Fields.Item("statooprovincia").Value = statooprovincia.Text
            If Not IsNt(Cap.Text) Then rrcd1.Fields.Item("cap").Value = Cap.Text

            If Not IsNt(C_Stato) Then rrcd1.Fields.Item("IdStato").Value = C_Stato Else rrcd1.Fields.Item("IdStato").Value = 0

            If Not IsNt(telefonoufficio.Text) Then rrcd1.Fields.Item("telefonoufficio").Value = telefonoufficio.Text
            If Not IsNt(Numerofax.Text) Then rrcd1.Fields.Item("numerofax").Value = Numerofax.Text
            If Not IsNt(Indirizzopostaelettronica.Text) Then rrcd1.Fields.Item("indirizzopostaelettronica").Value =
              Indirizzopostaelettronica.Text

            If Not IsNt(C_Pagamento) Then rrcd1.Fields.Item("IDPagamento").Value = C_Pagamento Else rrcd1.Fields.Item("IDPagamento").Value = 0

            If Not IsNt(C_primo_contatto) Then rrcd1.Fields.Item("ChiamatoDa").Value = C_primo_contatto
            If Not IsNt(C_tipo_contatto) Then rrcd1.Fields.Item("idtipoanagrafica").Value = C_tipo_contatto
            If Not IsNt(Note_contatto.Text) Then rrcd1.Fields.Item("Note").Value = Note_contatto.Text
            If Not IsNt(C_Sede) Then rrcd1.Fields.Item("idsede").Value = C_Sede

            ' From here to the Update, a runtime error is skipped and execution moves to the next
            ' statement. An error in the Update goes to ErroreSalvataggio.
            On Error Resume Next

            If Not IsNt(C_IdGruppo) Then rrcd1.Fields.Item("IdGruppo").Value = C_IdGruppo Else rrcd1.Fields.Item("IdGruppo").Value = 0

            If Not IsNt(Codice_fiscale.Text) Then rrcd1.Fields.Item("Codicefiscale").Value = Codice_fiscale.Text
            If Not IsNt(p_iva.Text) Then rrcd1.Fields.Item("PartitaIva").Value = p_iva.Text

            If Not IsNt(Cab.Text) Then rrcd1.Fields.Item("Cab").Value = Cab.Text Else rrcd1.Fields.Item("Cab").Value = 0
            If Not IsNt(Abi.Text) Then rrcd1.Fields.Item("Abi").Value = Abi.Text Else rrcd1.Fields.Item("Abi").Value = 0
            If Not IsNt(Cin.Text) Then rrcd1.Fields.Item("Cin").Value = Cin.Text Else rrcd1.Fields.Item("Cin").Value = ""
            If Not IsNt(IBAN.Text) Then rrcd1.Fields.Item("IBAN").Value = IBAN.Text Else rrcd1.Fields.Item("IBAN").Value = ""
            If Not IsNt(BIC.Text) Then rrcd1.Fields.Item("BIC").Value = BIC.Text Else rrcd1.Fields.Item("BIC").Value = ""

            If Not IsNt(Badge.Text) Then rrcd1.Fields.Item("badge").Value = Badge.Text Else rrcd1.Fields.Item("badge").Value = ""
            If Not IsNt(C_Corrente.Text) Then rrcd1.Fields.Item("ccorrente").Value = C_Corrente.Text Else rrcd1.Fields.Item("ccorrente").Value = ""

            On Error GoTo ErroreSalvataggio
            rrcd1.Update()
            Close_rrcd()
        End If

        On Error Resume Next

        ' This statement runs only on the saved contact, and its Badge text is removed from its
        ' company name. Any error here is ignored because of the On Error Resume Next above.
        Dim cmdNome As New ADODB.Command
        cmdNome.ActiveConnection = cn
        cmdNome.CommandText = "UPDATE contatti set nomesocietà = Replace(Nomesocietà,Badge,'') WHERE idcontatto = ?"
        cmdNome.Parameters.Append(cmdNome.CreateParameter("idcontatto", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , Id_Fornitore))
        cmdNome.Execute()

        Me.Close()
        Exit Sub

ErroreSalvataggio:
        ' The message is captured before the recordset is cancelled and closed, so the dialog
        ' shows the error that caused the jump.
        Dim Messaggio As String = Err.Description
        ' A new contact that was not stored gets its id back to empty, so the next save inserts it.
        If rrcd1.EditMode = ADODB.EditModeEnum.adEditAdd Then Id_Fornitore = 0
        ' Any pending add or edit is cancelled before Close_rrcd releases the recordset.
        If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        MsgBox(Messaggio, MsgBoxStyle.Critical)

    End Sub

    ''' <summary>
    ''' Deletes the shown contact only after a permission check and a Yes/No confirmation. The
    ''' contact must also have no rows in partitadoppia and none in donatori.
    ''' </summary>
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click

        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        If MsgBox(S_SicuroCancella(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        Dim rrbl As New ADODB.Recordset
        ' GROUP BY collapses the contact's partitadoppia rows to at most one, so EOF alone tells
        ' whether any exist.
        rrbl.Open("SELECT IDContatto From partitadoppia WHERE partitadoppia.IDContatto = " & Id_Fornitore &
     " GROUP BY partitadoppia.IDContatto", cn, ADODB.CursorTypeEnum.adOpenKeyset,
        ADODB.LockTypeEnum.adLockPessimistic)

        Dim cmdDonatori As New ADODB.Command
        cmdDonatori.ActiveConnection = cn
        cmdDonatori.CommandText = "SELECT idcontatto FROM donatori WHERE idcontatto = ?"
        cmdDonatori.Parameters.Append(cmdDonatori.CreateParameter("idcontatto", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , Id_Fornitore))
        Dim rrdn As New ADODB.Recordset
        rrdn.Open(cmdDonatori)
        ' Any row returned by the parameterised query marks the contact as a donor.
        Dim InDonatori As Boolean = Not rrdn.EOF
        rrdn.Close()

        If rrbl.EOF And Not InDonatori Then
            ' List rows are deleted first, then the contact itself. A contact that appears in
            ' donatori is not deleted and the locked message is shown instead.
            sql = "delete from contattidaelenco where idcontatto=" & Id_Fornitore
            ' The NOT EXISTS clause repeats the donor check inside each DELETE itself, so the
            ' statement removes nothing for a contact with a donatori row.
            sql = sql & vbCrLf & " and not exists (select idcontatto from donatori where donatori.idcontatto = contattidaelenco.idcontatto)"
            EseguiSqlComm(sql)
            sql = "delete from contatti where idcontatto=" & Id_Fornitore
            sql = sql & vbCrLf & " and not exists (select idcontatto from donatori where donatori.idcontatto = contatti.idcontatto)"
            EseguiSqlComm(sql)
            rrbl.Close()
            ' Cancella tells code outside this handler that the contact was removed. The Shown
            ' handler resets it to False.
            Cancella = True

            Me.Close()
        Else
            MsgBox(S_RcdLocked(), MsgBoxStyle.Critical)
            rrbl.Close()
        End If

    End Sub

    ''' <summary>
    ''' Saves through Salvataggio, then enables Frame2 and moves focus to Nome. When Id_Fornitore is
    ''' set afterwards, it also opens the Anagrafica_Nato form.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click


        Dim NameFile As String

        ' Clearing Errore first means only a failure reported by this Salvataggio call stops the
        ' steps below.
        Errore = False
        Salvataggio()

        If Errore Then Exit Sub

        ' The Shown handler disables Frame2 for a new contact, so it becomes usable only after a
        ' save here or in Command9.
        Frame2.Enabled = True
        Nome.Focus()

        If Not IsNt(Id_Fornitore) Then
            NameFile = "Anagrafica_Nato"
            TreatForms.LoadForm(NameFile, True)
        End If


    End Sub

    ''' <summary>
    ''' Runs the same save-and-enable sequence as Command8 without opening another form. It also
    ''' stops when IsNt holds for the length of the company name.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click

        Errore = False
        Salvataggio()

        If Errore = True Then Exit Sub

        If IsNt(Len(Nomesocietà.Text)) Then Exit Sub

        Frame2.Enabled = True
        Nome.Focus()

    End Sub


    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted

        If DataCombo1.SelectedValue Is Nothing Then Exit Sub

        ' C_Id takes the picked comune's IdAutoNumber, the value member set in the Shown handler.
        ' DataCombo1_Leave reads it to fill the related fields.
        C_Id = DataCombo1.SelectedValue
        Cap.Focus()

    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter

        With DataCombo1
            DataCombo1.Select(0, Len(DataCombo1.Text))
        End With

    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress

        ' Only Enter (character code 13) moves focus on, to the postal code.
        If Asc(eventArgs.KeyChar) <> 13 Then Exit Sub
        Cap.Focus()

    End Sub

    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp


        Dim Keycode As Short = eventArgs.KeyCode
        ' Modifier flags sit above the low 16 bits of KeyData, so integer division by &H10000
        ' leaves only them. Plain F3 gives 0, while Shift+F3 (&H10072) gives 1 and is ignored
        ' below.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting

            TreatForms.LoadForm("frmComuni", True) '  CARICO ELENCO COMUNI

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If


        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' F8 reloads the list with only the comuni whose name contains the typed text. Single
            ' quotes are doubled so a name with an apostrophe stays inside the SQL literal. The
            ' text is then reset to the name of the comune already held in C_Id.
            CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT idAutonumber, des_comune from comuni where des_comune like '%" & Replace(DataCombo1.Text, "'", "''") & "%' order by des_comune", "des_comune", "idAutonumber")
            DataCombo1.Text = CaricaValore("comuni", "des_comune", "idautonumber", C_Id)
        End If

    End Sub

    ''' <summary>
    ''' Fills city, province, state id and state combo from the comune in C_Id, and fills the postal
    ''' code as below. Nothing happens until a comune has been picked.
    ''' </summary>
    Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave

        If IsNt(C_Id) Then Exit Sub

        DataCombo1.Text = CaricaValore("comuni", "des_comune", "idautonumber", C_Id)

        ' The postal code is replaced only when it is empty or equals "00000", so a code typed by
        ' the user survives.
        If IsNt(Cap.Text) Then Cap.Text = CaricaValore("comuni", "COD_CAP", "idautonumber", C_Id)

        If Cap.Text = "00000" Then Cap.Text = CaricaValore("comuni", "COD_CAP", "idautonumber", C_Id)

        ' C_Stato comes from the comune and is written to IdStato on save. The state combo text is
        ' refreshed only when the comune has a state.
        C_Stato = CaricaValore("comuni", "idStato", "idautonumber", C_Id)
        statooprovincia.Text = CaricaValore("comuni", "DES_PROVIN", "idautonumber", C_Id)
        If Not IsNt(C_Stato) Then DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)

    End Sub

    Private Sub DataSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataSede.SelectionChangeCommitted


        If DataSede.SelectedValue Is Nothing Then Exit Sub
        ' C_Sede is the value the save checks for 0 and stores as idsede.
        C_Sede = DataSede.SelectedValue
        DataSede.Text = DataSede.GetItemText(DataSede.SelectedItem)
        ' Errors from the focus change are ignored.
        On Error Resume Next
        Indirizzo.Focus()

    End Sub


    Private Sub DataSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataSede.KeyUp

        Dim Keycode As Short = eventArgs.KeyCode
        ' eventArgs.Shift is a Boolean, so CShort gives -1 when Shift is held and 0 otherwise.
        ' Unlike in DataCombo1, Ctrl+F3 or Alt+F3 still opens the branch list here.
        Dim Shift As Short = CShort(eventArgs.Shift)

        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            TreatForms.LoadForm("frm_elenco_sedi", True) '  CARICO ELENCO SEDI
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Loads every branch into DataSede ordered by città, showing città with idsede as the value,
    ''' then shows the name of the branch in C_Sede. An empty C_Sede first takes Id_SedeGlobale.
    ''' </summary>
    Private Sub CaricaSedi()
        If IsNt(C_Sede) Then C_Sede = Id_SedeGlobale
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"

        CaricaValoriControlli.CaricaCB(DataSede, sql, "Città", "idsede")

        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub
    Private Sub DataSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSede.Enter
        ' An empty C_Sede becomes 0, so the lookup below gets a number.
        If IsNt(C_Sede) Then C_Sede = 0

        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        With DataSede
            DataSede.Select(0, Len(DataSede.Text))
        End With
    End Sub

    Private Sub DataSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataSede.KeyPress

        If Asc(eventArgs.KeyChar) <> 13 Then Exit Sub

        ' Enter does nothing until a branch is held in C_Sede.
        If IsNt(C_Sede) Then Exit Sub

        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        On Error Resume Next
        Indirizzo.Focus()

    End Sub

    ''' <summary>
    ''' Runs on every activation, including when focus returns from another form. While Ripeti is
    ''' True, the accounts, payment terms and branch lists are reloaded each time.
    ''' </summary>
    Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated

        If Ripeti = True Then

            Me.CaricaPConti()
            Me.CaricaCondiPagamento()
            Me.CaricaSedi()

        End If
    End Sub

    Private Sub StatoOProvincia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statooprovincia.Enter

        With statooprovincia
            statooprovincia.Select(0, Len(statooprovincia.Text))
        End With

    End Sub

    Private Sub StatoOProvincia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles statooprovincia.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves focus to the state combo.
        If KeyAscii = 13 Then DataCombo2.Focus()

    End Sub


    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        ' A direct pick replaces the C_Stato that DataCombo1_Leave derived from the comune.
        C_Stato = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        telefonoufficio.Focus()

    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter


        ' The text is rebuilt from C_Stato on entry, so a state derived from the comune shows even
        ' if nothing was picked here.
        DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)

        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With


    End Sub


    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter moves on only once a state id is held; otherwise focus stays in the combo.
        If KeyAscii = 13 Then

            If Not IsNt(C_Stato) Then
                DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)

                telefonoufficio.Focus()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles Shown rather than Load, so the lists are filled and the record is loaded after the
    ''' form is first displayed.
    ''' </summary>
    Private Sub Anagrafica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown

        TraduciFormAnagrafica()

        ' Cancella starts False each time the form is shown and becomes True only after a
        ' deletion.
        Cancella = False
        C_Sede = 0

        ' AND binds tighter than OR, so the filter keeps rows with number1 > 0 and idmacro 1, 3 or
        ' 4. A row with idmacro 2 is excluded even when number1 > 0.
        tblinput1 = "SELECT  idgruppo, budgetitem,dettagli,idmacro, number1 From GruppiCoge"
        tblinput1 += " where number1 > 0  and idmacro = 1"
        tblinput1 += " or number1 > 0  and idmacro = 3"
        tblinput1 += " or number1 > 0  and idmacro = 4"
        tblinput1 += " ORDER BY BudgetItem"

        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT * from comuni order by des_comune", "des_comune", "IdAutoNumber")
        CaricaValoriControlli.CaricaCB(DataCombo5, "SELECT IdFunzione, DescrizioneFunzione FROM funzione ORDER BY DescrizioneFunzione", "DescrizioneFunzione", "IdFunzione")

        ' All lists are loaded before the record is cleared or shown.
        Me.CaricaTipoAnagr()
        Me.CaricaSedi()
        Me.CaricaPConti()
        Me.CaricaCondiPagamento()


        ' Empty Id_Fornitore means a new contact, so the fields are cleared and Frame2 stays
        ' disabled until Command8 or Command9 saves. Otherwise the stored contact is shown and
        ' C_idfunzione starts at 0.
        If IsNt(Id_Fornitore) Then

            Me.Azzera()
            Frame2.Enabled = False


        Else

            Me.Visualizza()
            Me.Ridimensiona()
            C_idfunzione = 0

        End If

    End Sub


End Class
