' Drives the keyboard-led entry of payee compensation records on this form, where each handler
' checks the form's shared PD_ state, fills related fields through lookups such as CaricaValore,
' and moves focus to the next field. Picking a contact loads its withholding and debit accounts, a
' valid payee date opens the entry frames, and the site, administrative site, protocol number and
' budget item follow in that order. RACommand2 checks the inputs in sequence and then calls
' RARegistra, plus RARegistraPagamento when a payment date is present. RACommand3 deletes the
' selected grid row on its own connection and refreshes the totals.
Option Strict Off
Option Explicit On

#Region "Imports"

Imports ADODB

#End Region

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Enter (13) or Tab (9) is consumed so the bank combo does no default key processing, and
    ''' focus moves on to the payment date.
    ''' </summary>
    Private Sub RaDcBanca_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcBanca.KeyPress
        Dim Keyascii As Short = Asc(e.KeyChar)
        If Keyascii = 13 Or Keyascii = 9 Then
            e.Handled = True
            RADataPag.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the current item; On Error Resume Next
    ''' keeps a failure in RARidimensionaDett from stopping the selection.
    ''' </summary>
    Private Sub RADCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcBItem.Enter
        On Error Resume Next
        RARidimensionaDett()
        With RADcBItem
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' This event is raised only when the user commits a choice, so the budget-item account is
    ''' stored only from a deliberate selection and an empty selection is ignored.
    ''' </summary>
    Private Sub RADCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RADcBItem.SelectionChangeCommitted
        If RADcBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' &H80000005 is the OLE code for the system window background colour, which clears the red
        ' (&HFF&) highlight set by the Tab check in the KeyPress handler.
        RADcBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        PD_ContoSpese = RADcBItem.SelectedValue
        RADcBItem.Text = RADcBItem.GetItemText(RADcBItem.SelectedItem)
        RAImporto.Enabled = True
        RAImporto.Focus()
    End Sub

    ''' <summary>
    ''' Tab is caught by the first branch, so only Enter reaches the ElseIf branch below.
    ''' </summary>
    Private Sub RADCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcBItem.KeyPress
        Dim Keyascii As Short = Asc(e.KeyChar)
        If Keyascii = 9 Then
            e.Handled = True
            ' Tab checks the project against Controlla_progetti_PercipientiTmp; if that fails the
            ' combo is shown in red and keeps focus, otherwise entry jumps to the withholding
            ' combo.
            If Controlla_progetti_PercipientiTmp(PD_ProgR) = False Then
                MsgBox(S_WarnCambiaBLinesPerProg)
                On Error Resume Next
                RARidimensionaDett()
                RADcBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
                RADcBItem.Enabled = True
                RADcBItem.Focus()
            Else
                RADcRitenuta.Focus()
            End If

        ElseIf Keyascii = 13 Or Keyascii = 9 Then
            e.Handled = True
            ' Enter moves on to the amount only after a budget-item account has been stored in
            ' PD_ContoSpese.
            If Not IsNt(PD_ContoSpese) Then
                RAImporto.Enabled = True
                RAImporto.Focus()
            End If
        End If
    End Sub

    Private Sub RADcBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RADcBItem.KeyUp
        ' F9 with no Shift skips straight to the withholding combo.
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
            RADcRitenuta.Focus()
        End If
    End Sub

    ''' <summary>
    ''' A project is required first. A project id above 10000001 takes its site from Sede_progetto
    ''' and locks the combo. Otherwise the site comes from the contact's idsede, falling back to
    ''' Id_SedeGlobale when that field is empty.
    ''' </summary>
    Private Sub RADcSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcSede.Enter
        If IsNt(PD_ProgR) Then
            RADcProgetto.Focus()
            Exit Sub
        ElseIf Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            RADcSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            PD_SedeCom = Sede_progetto(PD_ProgR)
            PD_SedeAmm = 0
            If Not IsNt(PD_SedeCom) Then
                If IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Id_SedeGlobale
                    RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                End If
                RADcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                RADcSede.Enabled = False
                If UsaSedeAmm() = True Then
                    RADcSedeAmm.Focus()
                Else
                    RANrPr.Focus()
                End If
            End If
        Else
            If Not IsNt(PD_Contatto) Then
                ' rrcd0 is a shared recordset, so it is closed as soon as idsede has been read;
                ' ADO raises an error when Open is called on a recordset that is already open.
                rrcd0.Open("select idsede from contatti where idcontatto = " & PD_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not IsNt(rrcd0.Fields("idsede").Value) Then
                    PD_SedeCom = rrcd0.Fields("idsede").Value
                Else
                    PD_SedeCom = Id_SedeGlobale
                End If
                rrcd0.Close()
                If Not IsNt(PD_SedeCom) Then
                    If IsNt(PD_SedeAmm) Then
                        PD_SedeAmm = Id_SedeGlobale
                        RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                    End If
                    RADcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                End If
            End If
        End If
        ' The whole site text is selected in every branch that does not exit early, so typing
        ' replaces it.
        With RADcSede
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' A committed site runs RAPrepara_inserimento, defaults the administrative site to
    ''' Id_SedeGlobale when it is empty, and then sends focus to the administrative combo only if
    ''' UsaSedeAmm allows it, or to the protocol number otherwise.
    ''' </summary>
    Private Sub RADcSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RADcSede.SelectionChangeCommitted
        If RADcSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        PD_SedeCom = RADcSede.SelectedValue
        RADcSede.Text = RADcSede.GetItemText(RADcSede.SelectedItem)
        RAPrepara_inserimento()
        If Not IsNt(PD_SedeCom) Then
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
        End If
        ' Unlike the KeyPress path, the administrative site caption is refreshed here even when
        ' PD_SedeAmm was already set.
        RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        If UsaSedeAmm() = True Then
            RADcSedeAmm.Focus()
        Else
            RANrPr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Keyboard counterpart of the commit handler: focus moves on only once PD_SedeCom holds a
    ''' site, so an empty site keeps the user in the combo.
    ''' </summary>
    Private Sub RADcSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcSede.KeyPress
        Dim Keyascii As Short = Asc(e.KeyChar)
        If Keyascii = 13 Or Keyascii = 9 Then
            e.Handled = True
            RAPrepara_inserimento()
            If Not IsNt(PD_SedeCom) Then
                If IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Id_SedeGlobale
                    RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                End If
                If UsaSedeAmm() = True Then
                    RADcSedeAmm.Focus()
                Else
                    RANrPr.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The administrative site id is taken from the committed item, and focus goes to the protocol
    ''' number only when an id was obtained.
    ''' </summary>
    Private Sub RADcSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RADcSedeAmm.SelectionChangeCommitted
        If RADcSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        PD_SedeAmm = RADcSedeAmm.SelectedValue
        RADcSedeAmm.Text = RADcSedeAmm.GetItemText(RADcSedeAmm.SelectedItem)
        If Not IsNt(PD_SedeAmm) Then
            RANrPr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Entering the administrative combo without a project sends focus back to the project;
    ''' otherwise an empty administrative site is defaulted to Id_SedeGlobale when a site exists,
    ''' and its caption is loaded.
    ''' </summary>
    Private Sub RADcSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcSedeAmm.Enter
        If IsNt(PD_ProgR) Then
            RADcProgetto.Focus()
            Exit Sub
        Else
            If Not IsNt(PD_SedeCom) Then
                If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
            End If

            RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            With RADcSedeAmm
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab leaves the administrative combo only when PD_SedeAmm is set.
    ''' </summary>
    Private Sub RADcSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcSedeAmm.KeyPress
        Dim Keyascii As Short = Asc(e.KeyChar)
        If Keyascii = 13 Or Keyascii = 9 Then
            e.Handled = True
            If Not IsNt(PD_SedeAmm) Then
                RANrPr.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: contact, project, gross amount, document date, then
    ''' ControllaDate on the payee and report dates. The first check that fails focuses its field or
    ''' shows a message and stops the save.
    ''' </summary>
    Private Sub RACommand2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RACommand2.Click
        If IsNt(PD_Contatto) Then
            RADcContatti.Focus()
            Exit Sub
        ElseIf IsNt(PD_ProgR) Then
            RADcProgetto.Focus()
        ElseIf IsNt(RAEmLordo.Text) Then
            Call MsgBox(S_NoRcd())
        ElseIf IsNt(RADataDoc.Text) Then
            RADataDoc.Focus()
        ElseIf ControllaDate(CDate(RADataPercipienti.Text), CDate(RADataReport.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            RADataPercipienti.Focus()
        Else
            ' A report date outside the project's validity only raises a warning; the save still
            ' goes ahead.
            If DataValiditaProgetto(CDate(RADataReport.Text), PD_ProgR) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            ' When there is an IRPEF amount but no withholding account, focus goes to the
            ' withholding combo before anything is saved.
            If Not IsNt(RAIrpef.Text) And IsNt(PD_ArrIrpef) Then
                RADcRitenuta.Focus()
            Else
                ' If the administrative site is empty it is defaulted, and when UsaSedeAmm is True
                ' the save stops on that combo so the user can confirm it; clicking again proceeds
                ' because PD_SedeAmm is now set.
                If IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Id_SedeGlobale
                    RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                    If UsaSedeAmm() = True Then
                        RADcSedeAmm.Focus()
                        Exit Sub
                    End If
                End If
                ' A payment date needs a bank account before the payment can be registered.
                If Not IsNt(RADataPag.Text) And IsNt(PD_ContoBanca) Then
                    RADcBanca.Focus()
                ElseIf IsNt(PD_ArrIrpef) Then
                    RADcRitenuta.Focus()
                Else
                    RARidimensionaDett()
                    Cursor = System.Windows.Forms.Cursors.AppStarting
                    ' PD_Errore_Dati is cleared before the registration calls and checked after
                    ' them; if it is True afterwards, the handler exits and the entered data stays
                    ' on the form instead of being reset.
                    PD_Errore_Dati = False
                    RARegistra()
                    ' A payment is registered only when a payment date was entered.
                    If Not IsNt(RADataPag.Text) Then
                        RARegistraPagamento()
                    End If
                    ' The cursor is restored before the error check, so it returns to default
                    ' whether or not the save reported an error.
                    Cursor = System.Windows.Forms.Cursors.Default
                    If PD_Errore_Dati = True Then
                        Exit Sub
                    End If

                    ' After a successful save the header and detail are cleared, the last entry
                    ' number is refreshed from F_lastPn, and focus returns to the contact combo
                    ' for the next record.
                    RARidimensionaDett()
                    RAAzzera()
                    LastNrPn.Text = F_lastPn()
                    RAAzzera_dettaglio()
                    ViewTabPage11()
                    RADcContatti.Enabled = True
                    RADcContatti.Focus()
                    Close_rrcd()
                End If
            End If
        End If
    End Sub

    Private Sub RACommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RACommand3.Click
        Dim cn1 As Connection
        ' Deleting needs AB_Cancella and an explicit Yes; any other answer leaves the data
        ' untouched.
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
            Exit Sub
        ElseIf Not IsNt(RADataGrid1.Rows.Count) Then
            cn1 = New Connection
            cn1.Open("", "", "")
            ' The row is identified by the IdAutonumber cell of the grid's current row and deleted
            ' from the table named in Tabella_Percipienti.
            Stringa_elimina = "delete  from " & Tabella_Percipienti & " where idautonumber =" & RADataGrid1.Rows.Item(RADataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
            EseguiEChiudi(cn1, Stringa_elimina)
            cn1 = Nothing

            ' Errors are ignored from here on so that resizing, clearing the detail and
            ' recalculating the totals all run after the delete.
            On Error Resume Next
            RARidimensionaDett()
            RAAzzera_dettaglio()
            RATotale_Percipienti()
            RADcBItem.Enabled = True
            RADcBItem.focus()
        End If
    End Sub

    ''' <summary>
    ''' The Finally block closes the connection even when Execute throws; the exception then still
    ''' reaches the caller.
    ''' </summary>
    Private Sub EseguiEChiudi(ByVal cn1 As Connection, ByVal Stringa As String)
        Try
            cn1.Execute(Stringa)
        Finally
            cn1.Close()
        End Try
    End Sub

    Private Sub RADataPercipienti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADataPercipienti.Enter
        With RADataPercipienti
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab needs PD_ContoD, which is loaded when a contact is chosen, so a missing debit
    ''' account sends the user back to the contact.
    ''' </summary>
    Private Sub RADataPercipienti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RADataPercipienti.KeyPress
        Dim Keyascii As Short = Asc(eventArgs.KeyChar)
        Dim Validita As Boolean
        If Keyascii = 13 Or Keyascii = 9 Then
            eventArgs.Handled = True
            If IsNt(PD_ContoD) Then
                Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
                RADcContatti.Focus()
                Exit Sub
            End If
            Dim Testo As String = RADataPercipienti.Text
            ' Formatta_data reports validity through Validita; Testo is written back only
            ' afterwards, so the field shows whatever form Formatta_data leaves in it.
            Formatta_data(Testo, Validita)
            If Validita = False Then
                With RADataPercipienti
                    .Select(0, Len(.Text))
                End With
                RADataPercipienti.Focus()
                Exit Sub
            End If
            RADataPercipienti.Text = Testo
            ' A date that DataDefinitivaLeggi rejects keeps focus in the field.
            If DataDefinitivaLeggi(CDate(RADataPercipienti.Text)) = False Then
                MsgBox(S_WrongDate)
                RADataPercipienti.Focus()
                Exit Sub
            End If

            ' A valid date reveals the entry frames and ends with focus on the report date, after
            ' the intermediate Focus calls.
            RAFrame1.Visible = True
            RAFrame3.Visible = True
            RAPrepara_inserimento()
            RADataReport.Enabled = True
            RADataReport.Focus()
            RACombo1.Enabled = True
            RADataPercipienti.Enabled = True
            RADataPercipienti.Focus()
            RADataReport.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the payee date by any route, such as the mouse, still enables the report date.
    ''' </summary>
    Private Sub RADataPercipienti_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADataPercipienti.Leave
        RADataReport.Enabled = True
    End Sub

    ''' <summary>
    ''' A committed contact loads the currency, the withholding account from FF_Irpef with its
    ''' caption, and the debit account from IdContoRiLeggi passed through Variabile_passaggio, then
    ''' opens the payee date.
    ''' </summary>
    Private Sub RADcContatti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RADcContatti.SelectionChangeCommitted
        If RADcContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Dim rsCD1 As New Recordset
        PD_Contatto = RADcContatti.SelectedValue
        RADcContatti.Text = RADcContatti.GetItemText(RADcContatti.SelectedItem)
        If Not IsNt(PD_Contatto) Then
            PD_Val = 1001
            RADcValute.Text = "Euro"
            PD_ArrIrpef = FF_Irpef(PD_Contatto)
            RADcRitenuta.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ArrIrpef)
            Variabile_passaggio = PD_Contatto
            PD_ContoD = IdContoRiLeggi(Variabile_passaggio)
            ' Errors are ignored only for the control-enabling steps below, after the accounts
            ' have been loaded.
            On Error Resume Next
            RAFrame1.Enabled = True
            RAFrame3.Enabled = True
            RACombo1.Visible = True
            RACombo1.Enabled = True
            RADataPercipienti.Enabled = True
            RADataPercipienti.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the commit handler, this path does not reload PD_ArrIrpef; it re-reads the contact
    ''' caption from contatti and reloads PD_ContoD for the contact already stored.
    ''' </summary>
    Private Sub RADcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcContatti.KeyPress
        Dim rsCD1 As New Recordset
        Dim Keyascii As Short = Asc(e.KeyChar)
        If Keyascii = 13 Or Keyascii = 9 Then
            e.Handled = True
            If IsNt(PD_Contatto) Then
                Exit Sub
            End If
            PD_Val = 1001
            RADcValute.Text = "Euro"
            RADcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
            Variabile_passaggio = PD_Contatto
            PD_ContoD = IdContoRiLeggi(Variabile_passaggio)
            On Error Resume Next
            RAFrame1.Enabled = True
            RAFrame3.Enabled = True
            RACombo1.Visible = True
            RACombo1.Enabled = True
            RADataPercipienti.Enabled = True
            RADataPercipienti.Focus()
        End If
    End Sub

    Private Sub RADcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcContatti.Enter
        With RADcContatti
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RADcContatti_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RADcContatti.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier flags in the Keys enum sit above &HFFFF, so integer division by &H10000 leaves
        ' zero only when no Shift, Ctrl or Alt is held.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' F8 reloads the combo with contacts of the listed registry types whose name, badge, or
        ' name plus badge contain the typed text.
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " (IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 19) "
            sql = sql & vbCrLf & " AND ( "
            ' The typed text passes through Controlla_Likestringa before it is placed in the LIKE
            ' patterns.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(RADcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(RADcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(RADcContatti.Text) & "%' )"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            On Error Resume Next
            CaricaCB(RADcContatti, sql, "nomesocietà", "idcontatto")
            ' CaricaCB repopulates the list, so the caption of the stored contact is restored
            ' afterwards.
            If Not IsNt(PD_Contatto) Then
                RADcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If
        End If
        ' F9 loads the same registry types without the text filter.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " (IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 19) "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            On Error Resume Next
            CaricaCB(RADcContatti, sql, "nomesocietà", "idcontatto")
            If Not IsNt(PD_Contatto) Then
                RADcContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If
        End If

        ' F3 clears Id_Fornitore, sets RipetiRA, opens the registry form and hides this one so a
        ' new contact can be created.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Cursor = System.Windows.Forms.Cursors.AppStarting
            Id_Fornitore = 0
            RipetiRA = True
            Call TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The default description starts with "Compenso ", or "Compenso Non Imp. " when the IRPEF rate
    ''' is empty, and the checked VAT box overrides both. The contact name is appended and the
    ''' result cut to 60 characters; a contact "Studio Alfa" with a rate gives "Compenso  Studio
    ''' Alfa", with two spaces.
    ''' </summary>
    Private Sub RADescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADescription.Enter
        On Error Resume Next
        Dim LaSt As String = "Compenso "
        If IsNt(RAAlIrpef.Text) Then
            LaSt = "Compenso Non Imp. "
        End If
        If RACheck1.CheckState = System.Windows.Forms.CheckState.Checked Then
            LaSt = "IVA su Compenso "
        End If
        LaSt = Mid(LaSt & " " & RADcContatti.Text, 1, 60)
        RADescription.Text = LaSt
        With RADescription
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' An empty description keeps focus here; otherwise the text is cut to 60 characters, stored in
    ''' PD_Descrizione, and focus moves to the reference number.
    ''' </summary>
    Private Sub RADescription_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADescription.KeyPress
        Dim Keyascii As Short = Asc(e.KeyChar)
        If Keyascii = 13 Or Keyascii = 9 Then
            e.Handled = True
            If IsNt(RADescription.Text) Then
                Exit Sub
            Else
                PD_Descrizione = Mid(RADescription.Text, 1, 60)
                RADescription.Text = PD_Descrizione
                RARef_Nr.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab on the protocol number moves on to the budget-item combo, the next step in the
    ''' entry order.
    ''' </summary>
    Private Sub RANrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RANrPr.KeyPress
        Dim Keyascii As Short = Asc(eventArgs.KeyChar)
        If Keyascii = 13 Or Keyascii = 9 Then
            eventArgs.Handled = True
            RADcBItem.focus()
        End If
    End Sub

End Class
