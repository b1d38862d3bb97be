' Event handlers on a form for entering and saving a compensation entry: a document date, a report
' date, a project, an operating and an administrative site, a contact, a description, a reference,
' a currency, the amounts and the accounts, saved from RALCommand1. Handlers exchange data through
' shared fields such as PD_SedeCom, PD_SedeAmm, PD_ProgR, PD_Contatto, PD_Val, PD_ArrIrpef and
' PD_ContoD; a combo stores its id when a selection is committed, and the save handler reads the
' ids back. Enter or Tab (character codes 13 and 9) is swallowed and moves focus along a fixed
' path, for example document date, then report date, then project, and contact, then description,
' then reference, then currency, then payment. Enter handlers send focus back to an earlier field
' when something it needs is still missing.
#Region "Imports"
Imports VB = Microsoft.VisualBasic

#End Region

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

#Region "Controlli"
#End Region

#Region "Dichiarazioni Variabili"

#End Region

#Region "RISORSE FATTE"
    ''' <summary>
    ''' Runs only when the user commits a choice in the list. A null SelectedValue exits early, so
    ''' PD_SedeCom keeps its previous id.
    ''' </summary>
    Private Sub RALDcSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALDcSede.SelectionChangeCommitted
        If RALDcSede.SelectedValue Is Nothing Then
            Exit Sub
        End If

        PD_SedeCom = RALDcSede.SelectedValue
        RALDcSede.Text = RALDcSede.GetItemText(RALDcSede.SelectedItem)

        ' The administrative site is set to the global site only when it is still empty, so a site
        ' chosen earlier survives a new operating-site choice.
        If IsNothing.IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = Id_SedeGlobale
            RALDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        End If
        ' UsaSedeAmm decides whether the administrative-site combo is visited or skipped in favour
        ' of the contact.
        If Funzioni.UsaSedeAmm() = True Then
            RALDcSedeAmm.Focus()
        Else
            RALDcContatto.Focus()
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' The key is marked handled so Enter or Tab does not reach the combo, and the handler moves
    ''' focus itself.
    ''' </summary>
    Private Sub RALDcSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDcSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(PD_SedeAmm) = True Then
                PD_SedeAmm = Id_SedeGlobale
                RALDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If
            ' After the default above, this branch is skipped only when Id_SedeGlobale is itself
            ' empty. In that case focus stays in the site combo.
            If IsNothing.IsNt(PD_SedeAmm) = False Then
                RALDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                If Funzioni.UsaSedeAmm() = True Then
                    RALDcSedeAmm.Focus()
                Else
                    RALDcContatto.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub RALDcSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALDcSedeAmm.SelectionChangeCommitted
        If RALDcSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If

        PD_SedeAmm = RALDcSedeAmm.SelectedValue
        RALDcSedeAmm.Text = RALDcSedeAmm.GetItemText(RALDcSedeAmm.SelectedItem)

        ' Focus moves on only when the committed id is not empty.
        If IsNothing.IsNt(PD_SedeAmm) = False Then
            RALDcContatto.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next makes any failing lookup skip its statement, so a failed query leaves
    ''' the combo text unchanged instead of raising an error.
    ''' </summary>
    Private Sub RALDcSedeAmm_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALDcSedeAmm.Leave
        '-----------------
        ' LOSTFOCUS della combo su sede Amministrativa
        On Error Resume Next
        If IsNothing.IsNt(PD_SedeCom) = False Then
            ' The currency list is reloaded whenever an operating site is set. The displayed
            ' currency and project texts are then rebuilt from PD_Val and PD_ProgR, because
            ' reloading the list replaces the combo contents.
            sql = StringaDcValute()
            CaricaCB(RALDcValuta, sql, "descrizione", "id")
            RALDcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)
            RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        End If

    End Sub

    ''' <summary>
    ''' A project is required before the administrative site. Without one, focus is sent straight
    ''' back to the project combo.
    ''' </summary>
    Private Sub RALDcSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDcSedeAmm.Enter
        ' Se manca il progetto torna al progetto
        If IsNothing.IsNt(PD_ProgR) = True Then
            RALDcProgetto.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = Id_SedeGlobale
        End If
        RALDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        ' The whole text is selected so the next keystroke replaces it.
        RALDcSedeAmm.Select(0, Len(RALDcSedeAmm.Text))
    End Sub

    Private Sub RALDcSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDcSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(PD_SedeAmm) = False Then
                RALDcContatto.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first one that fails puts focus on the field to correct
    ''' and exits. Only a failed date range also shows the S_WrongDate message; every other failure
    ''' just moves focus.
    ''' </summary>
    Private Sub RALCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALCommand1.Click
        '--------------------------------------------------
        ' registrazione della prima nota delle anticipazioni
        '--------------------------------------------------------
        'controllo se pagamento indicato e contobanca non =0
        If IsNothing.IsNt(RALPagamento.Text) = False And IsNothing.IsNt(PD_ContoBanca) = True Then
            RALDCBItem1.Focus()
            Exit Sub
        End If
        'Controlli in uscita controllo la data inserita
        If Information.IsDate(RALData.Text) = False Then
            RALData.Focus()
            Exit Sub
        End If
        If Information.IsDate(RALData_report.Text) = False Then
            RALData_report.Focus()
            Exit Sub
        End If
        ' The first call passes the document date as both bounds; the second passes the document
        ' date and the report date, both with the current project and the global site.
        If ControllaDate(CDate(RALData.Text), CDate(RALData.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            RALData.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(RALData.Text), CDate(RALData_report.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            RALData_report.Focus()
            Exit Sub
        End If
        'controllo se descrizione esiste
        If IsNothing.IsNt(RALDescription.Text) = True Then
            RALDescription.Focus()
            Exit Sub
        End If

        'controllo se contatto selezionato
        If IsNothing.IsNt(PD_Contatto) = True Then
            RALDcContatto.Focus()
            Exit Sub
        End If

        'controllo se progetto selezionato
        If IsNothing.IsNt(PD_ProgR) = True Then
            RALDcProgetto.Focus()
            Exit Sub
        End If

        'controllo se inserito TotaleRitenuta
        If Not IsNumeric((RALTotaleRit.Text)) Then
            RALTotaleRit.Focus()
            Exit Sub
        End If

        'controllo se conto del contatto esiste
        If IsNothing.IsNt(PD_ContoD) = True Then
            RALDcContatto.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(PD_ArrIrpef) = True Then
            RALDCBItem2.Focus()
            Exit Sub
        End If

        'controllo se conto selezionato esiste
        If IsNothing.IsNt(PD_ContoSpese) = True Then
            RALDCBItem.Focus()
            Exit Sub
        End If
        'controllo descrizione conto banca esista
        If IsNothing.IsNt(PD_ContoBanca) = True And IsNothing.IsNt(RALPagamento.Text) = False Then
            RALDCBItem1.Focus()
            Exit Sub
        End If
        ' Se c'è progetto identifica la sede
        If Not IsNothing.IsNt(PD_ProgR) And PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)

        ' For project ids above 10000001 the statement above has already replaced the operating
        ' site with Sede_progetto's result. If the site is still empty, the user goes back to the
        ' project.
        If IsNothing.IsNt(PD_SedeCom) = True Then
            RALDcProgetto.Focus()
            Exit Sub
        End If

        ' When the administrative site is missing, focus goes to its combo only if UsaSedeAmm
        ' allows that combo to be used; otherwise it goes to the project.
        If IsNothing.IsNt(PD_SedeAmm) = True Then
            If UsaSedeAmm() = True Then
                RALDcSedeAmm.Focus()
            Else
                RALDcProgetto.Focus()
            End If
            Exit Sub
        End If

        ' ---------------------------
        ' Registrazione dei dati
        ' --------------------------
        RALCC_totale = RALTotCPartite.Text
        ' RALCC_totale is copied from the counterpart total just before RALGG_Salvataggio runs.
        RALGG_Salvataggio()

        ' F_lastPn is called after the save, and its result is shown in LastNrPn before RALAzzera
        ' runs.
        LastNrPn.Text = F_lastPn()
        RALAzzera()
        'Richiamo la procedura che posiziono sulle registrazioni
        'con la tab 4
        ViewTabPage4()
        'Rimetto il focus sulla data
        RALData.Focus()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Today is written only into an empty field, as text in the current culture's date format.
    ''' </summary>
    Private Sub RALData_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALData.Enter
        ' mettere la data del giorno
        If IsNothing.IsNt(RALData.Text) = True Then
            RALData.Text = Today
        End If
        With RALData
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RALData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RALData.KeyPress
        ' Val_Data and valida are shared fields. Formatta_data is called on them, and both are
        ' read back afterwards to decide whether the date is accepted.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then ' Enter o Tab
            eventArgs.Handled = True
            Val_Data = RALData.Text
            Formatta_data(Val_Data, valida)
            ' An invalid date keeps focus with the text selected. A valid one replaces the typed
            ' text with Val_Data, shows RALFrame2 and moves to the report date.
            If valida = False Then
                With RALData
                    .Select(0, Len(.Text))
                End With
                RALData.Focus()
            Else
                RALData.Text = Val_Data
                RALFrame2.Visible = True

                RALData_report.Focus()
            End If
        End If
    End Sub


    Private Sub RALData_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALData_report.Enter
        On Error Resume Next
        If Information.IsDate(RALData.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            RALData.Focus()
            Exit Sub
        End If
        ' Select Case on a Boolean: the Case True branch runs when DataDefinitivaLeggi returns
        ' False for the document date, and focus goes back to that date.
        Select Case DataDefinitivaLeggi(CDate(RALData.Text)) = False
            Case True
                RALData.Focus()
                Exit Sub
        End Select
        ' The report date copies the document date when it is empty or equal to today. For
        ' example, a document date of 15/03 with the report date still on today's date gives a
        ' report date of 15/03.
        If RALData_report.Text = "" Or CDate(RALData_report.Text) = CStr(Today) Then
            RALData_report.Text = RALData.Text
        End If
        With RALData_report
            .Select(0, Len(.Text))
        End With
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same validation as the document date; on success focus goes to the project combo.
    ''' </summary>
    Private Sub RALData_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RALData_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then ' Enter o Tab 
            eventArgs.Handled = True
            Val_Data = RALData_report.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With RALData_report
                    .Select(0, Len(.Text))
                End With
                RALData_report.Focus()
            Else
                RALData_report.Text = Val_Data
                RALFrame2.Visible = True
                RALDcProgetto.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The contact name is reloaded from PD_Contatto before the default description is built, so
    ''' the text reflects the stored id and not whatever was typed.
    ''' </summary>
    Private Sub RALDescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDescription.Enter
        Dim testo As String
        On Error Resume Next
        '-----------------------------------------------
        'PRENDO LA DESCRIZIONE DEL CONTATTO E RIEMPIO IL DACONTATTO
        'E UNA DESCRIZIONE DEFAULT PER LE ANTICIPAZIONI
        ' --------------------------------------------------------
        RALDcContatto.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        testo = "Compenso "
        ' Because testo already ends in a space, the default reads "Compenso", two spaces, then
        ' the contact name, cut to 60 characters.
        testo = Mid(testo & " " & RALDcContatto.Text, 1, 60)
        ' The default is applied only to an empty description, so edited text is kept when the
        ' field is entered again.
        If IsNothing.IsNt(RALDescription.Text) = True Then
            RALDescription.Text = testo
        End If
        With RALDescription
            RALDescription.Select(0, Len(RALDescription.Text))
        End With
    End Sub

    Private Sub RALDescription_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDescription.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            RALRef_Nr.Focus()
        End If
    End Sub

    Private Sub RALDescription_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDescription.Leave
        ' Allarga la variabile
        On Error Resume Next
        ' The stored description is cut to the same 60-character limit as the default.
        PD_Descrizione = VB.Left(RALDescription.Text, 60)
        Exit Sub
    End Sub

    ''' <summary>
    ''' A null SelectedValue exits early, leaving the previous contact and the accounts derived from
    ''' it unchanged.
    ''' </summary>
    Private Sub RALDcContatto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALDcContatto.SelectionChangeCommitted
        If RALDcContatto.SelectedValue Is Nothing Then
            Exit Sub
        End If

        PD_Contatto = RALDcContatto.SelectedValue
        RALDcContatto.Text = RALDcContatto.GetItemText(RALDcContatto.SelectedItem)

        If IsNothing.IsNt(PD_Contatto) = False Then
            ' Committing a contact derives the two accounts the save needs. PD_ArrIrpef comes from
            ' FF_Irpef and is shown in RADcRitenuta, and PD_ContoD comes from IdContoRiLeggi
            ' through Variabile_passaggio.
            PD_ArrIrpef = FF_Irpef(PD_Contatto)
            RADcRitenuta.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ArrIrpef)
            Variabile_passaggio = PD_Contatto
            PD_ContoD = IdContoRiLeggi(Variabile_passaggio)
            RALDescription.Focus()
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Shift is compared with 0, so each key acts only without Shift. F8 lists contacts of the
    ''' listed IdTipoAnagrafica values whose name, badge or city contains the typed text; F9 lists
    ''' every contact of those types.
    ''' </summary>
    Private Sub RALDcContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RALDcContatto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' '  +Città + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " (IdTipoAnagrafica = 2 OR IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 10 Or IdTipoAnagrafica = 19) AND"
            sql = sql & vbCrLf & "  ( "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(RALDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(RALDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or Città like '%" & Controlla_Likestringa(RALDcContatto.Text) & "%' " & ")"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' '  + Città + ' ' + Badge"
            ' Errors from loading the list or reading the stored name are skipped. Afterwards the
            ' name of the contact already in PD_Contatto is shown again.
            On Error Resume Next
            CaricaCB(RALDcContatto, sql, "nomesocietà", "idcontatto")
            If IsNothing.IsNt(PD_Contatto) = False Then
                RALDcContatto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Città + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            sql = sql & vbCrLf & " (IdTipoAnagrafica = 2 OR IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 10 Or IdTipoAnagrafica = 19) "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' +Città + ' ' + Badge"
            On Error Resume Next
            CaricaCB(RALDcContatto, sql, "nomesocietà", "idcontatto")
            If IsNothing.IsNt(PD_Contatto) = False Then
                RALDcContatto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If
        End If
        ' F3 needs typed text other than "Seleziona". It clears PD_Contatto and Id_Fornitore, sets
        ' RipetiRAL, opens the "anagrafica" form and hides this one.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            If IsNothing.IsNt(RALDcContatto.Text) = False And RALDcContatto.Text <> "Seleziona" Then
                Cursor = Cursors.WaitCursor
                PD_Contatto = 0
                Id_Fornitore = 0
                Me.RipetiRAL = True
                LoadForm("anagrafica", True)
                Me.Hide()
                Cursor = Cursors.Default
            End If
        End If
    End Sub

    ''' <summary>
    ''' The contact cannot be chosen until both dates parse and DataDefinitivaLeggi accepts each
    ''' one. The first date that fails gets the focus.
    ''' </summary>
    Private Sub RALDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDcContatto.Enter
        On Error Resume Next
        ' Controllo delle date prima di scegliere il contatto
        If Information.IsDate(RALData.Text) = False Then
            RALData.Focus()
            Exit Sub
        End If
        If Information.IsDate(RALData_report.Text) = False Then
            RALData_report.Focus()
            Exit Sub
        End If
        Select Case DataDefinitivaLeggi(CDate(RALData.Text)) = False
            Case True
                RALData.Focus()
                Exit Sub
        End Select
        Select Case DataDefinitivaLeggi(CDate(RALData_report.Text)) = False
            Case True
                RALData_report.Focus()
                Exit Sub
        End Select

        If IsNothing.IsNt(PD_Contatto) = False Then
            RALDcContatto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà +' '+Badge", "idcontatto", PD_Contatto)
        End If
        ' The project text is rebuilt from PD_ProgR whenever the contact field is entered.
        RALDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

        RALDcContatto.Select(0, Len(RALDcContatto.Text))
    End Sub

    Private Sub RALDcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDcContatto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            'controllo se contatto selezionato esiste
            If IsNothing.IsNt(PD_Contatto) = False Then
                ' The contact's type row is read to take its IDConto into PD_Conto. The shared
                ' recordset rrcd21 is opened and closed within the handler, so it is closed again
                ' before the next lookup.
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & PD_Contatto & ";"

                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                        ADODB.LockTypeEnum.adLockPessimistic)
                PD_Conto = rrcd21.Fields!idconto.Value
                rrcd21.Close()
                RALDescription.Focus()
            Else
                ' Enter or Tab without a stored contact keeps focus here.
                RALDcContatto.Focus()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leave repeats the same lookup as KeyPress, so PD_Conto is updated however focus leaves.
    ''' After Enter the lookup runs twice, because KeyPress moves focus and that raises Leave.
    ''' </summary>
    Private Sub RALDcContatto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDcContatto.Leave
        'controllo se contatto selezionato esiste
        If IsNothing.IsNt(PD_Contatto) = False Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & PD_Contatto & ";"

            rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            PD_Conto = rrcd21.Fields!idconto.Value
            rrcd21.Close()
        End If
    End Sub

    Private Sub RALRef_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RALRef_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then ' Enter o Tab
            eventArgs.Handled = True
            RALDcValuta.Focus()
        End If
    End Sub

    Private Sub RALDCValuta_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALDcValuta.SelectionChangeCommitted
        If RALDcValuta.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The currency id is kept in PD_Val, which the administrative-site Leave handler uses to
        ' restore the displayed currency.
        PD_Val = RALDcValuta.SelectedValue
        RALDcValuta.Text = RALDcValuta.GetItemText(RALDcValuta.SelectedItem)

        RALPagamento.Focus()
        Exit Sub
    End Sub

    Private Sub RALDCValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDcValuta.Enter
        With RALDcValuta
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab advances to the payment only once a currency id is stored.
    ''' </summary>
    Private Sub RALDCValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDcValuta.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(PD_Val) = False Then
                RALPagamento.Focus()
            End If
        End If
    End Sub

    Private Sub RALDCBItem2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALDCBItem2.SelectionChangeCommitted
        If RALDCBItem2.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The committed id replaces the Irpef account that was derived from the contact.
        PD_ArrIrpef = RALDCBItem2.SelectedValue
        RALDCBItem2.Text = RALDCBItem2.GetItemText(RALDCBItem2.SelectedItem)

        ' If the committed id is empty, focus stays here, because the save requires PD_ArrIrpef.
        If IsNothing.IsNt(PD_ArrIrpef) = True Then
            RALDCBItem2.Focus()
            Exit Sub
        End If
        RALCommand1.Focus()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Enter or Tab moves to the save button without checking the account; the save handler checks
    ''' it.
    ''' </summary>
    Private Sub RALDCBItem2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDCBItem2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            RALCommand1.Focus()
        End If
        Exit Sub
    End Sub

    Private Sub RALPagamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALPagamento.Enter
        On Error Resume Next

        ' The whole payment text is selected so typing replaces it.
        With RALPagamento
            .Select(0, Len(.Text))
        End With
    End Sub


#End Region
End Class
