' Guides data entry through the fields of this form, mostly by keyboard. Each KeyPress handler
' reacts only to Enter (13) or Tab (9). It marks the key as handled, checks or normalises the
' field, and stores the value in shared variables such as PD_Contatto, PD_Descrizione and PD_Val.
' It then enables and focuses the next control, so the order of fields is set in code. Amount
' boxes go through ImportoConVirgola, ControllaVirgola and FormatNumber, and non-numeric input
' turns into "0,00". BPLTotale_busta runs after every amount so the total keeps up. Enter handlers
' select the whole text so that typing replaces the old value.
Option Strict Off
Option Explicit On
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Function keys on the contact combo act only when Shift is not held. F3 opens the
    ''' "anagrafica" form, F8 reloads the list filtered by the typed text, and F9 reloads the full
    ''' list of contacts with IdTipoAnagrafica = 7.
    ''' </summary>
    Private Sub BPLDcContatti_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPLDcContatti.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Id_Fornitore and RipetiBpl are set before LoadForm, so they already hold these
            ' values when the other form starts. The cursor shows AppStarting only while that form
            ' loads.
            Id_Fornitore = 0
            RipetiBpl = True
            TreatForms.LoadForm("anagrafica", True)
            ' Hide keeps this form and its field values in memory; closing it would lose them.
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        '--------PICCOLA RICERCA IN MEZZO-----
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            ' A contact matches if the typed text appears anywhere in its company name, badge or
            ' city. For example, "Ro" becomes LIKE '%Ro%' on each of the three columns. The text
            ' goes through Controlla_Likestringa before it is put into the query.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' '+ Città + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (nomesocietà like '%" & Controlla_Likestringa(BPLDcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(BPLDcContatti.Text) & "%' "
            sql = sql & vbCrLf & " or Città like '%" & Controlla_Likestringa(BPLDcContatti.Text) & "%' "
            ' The parenthesis closes the three ORs, so the IdTipoAnagrafica filter applies to all
            ' of them. Without it, AND binds tighter and would restrict only the city branch.
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " AND IdTipoAnagrafica = 7  "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' '+ Città + ' ' + Badge"
            ' The list shows the concatenated alias nomesocietà, and idcontatto is the value
            ' behind each item.
            CaricaCB2(BPLDcContatti, sql, "nomesocietà", "idcontatto")
            ' From here to the end of the handler, runtime errors are skipped, including in the F9
            ' block below. If the lookup fails, the combo keeps the text it already had.
            On Error Resume Next
            ' Restores the display text of the contact held in PD_Contatto, because reloading the
            ' list can change what the combo shows.
            BPLDcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            ' Same query as F8 but without the text filter, so every contact with IdTipoAnagrafica
            ' = 7 is listed.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Città + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " WHERE IdTipoAnagrafica = 7  "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Città + ' ' + Badge"
            CaricaCB2(BPLDcContatti, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BPLDcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab confirms the contact only when IsNt(PD_Contatto) is false. If it is true, the
    ''' key is swallowed and focus stays here.
    ''' </summary>
    Private Sub BPLDcContatti_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLDcContatti.KeyPress
        Dim Nome As String
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            If Not IsNt(PD_Contatto) Then
                ' The badge name from F_Badge goes into N_Badge, and the contact id goes into
                ' Id_Badge, so later code can read both without asking the combo again.
                Nome = F_Badge(PD_Contatto)
                N_Badge = Nome
                Id_Badge = PD_Contatto
                BPLFrame2.Enabled = True
                BPLCombo1.Visible = True
                BPLCombo1.Enabled = True
                ' Focus goes to BPLCombo1 and then straight on to BPLDatabusta, so the date box is
                ' where the user ends up.
                BPLCombo1.Focus()
                BPLDatabusta.Enabled = True
                BPLDatabusta.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Choosing a description from the list appends the contact text unless it is already
    ''' contained. For example, "Rimborso" with contact "Alfa" becomes "Rimborso Alfa".
    ''' </summary>
    Private Sub BPLCampoDes_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPLCampoDes.SelectionChangeCommitted
        If BPLCampoDes.SelectedValue Is Nothing Then Exit Sub
        PD_Descrizione = BPLCampoDes.Text 'aggiorno variabile
        ' Like with a leading and trailing * tests for containment, so the contact is never
        ' appended twice when the user reselects.
        If Not PD_Descrizione Like "*" & BPLDcContatti.Text & "*" Then
            PD_Descrizione = PD_Descrizione & " " & BPLDcContatti.Text
        End If
        BPLCampoDes.Text = PD_Descrizione
        ' The description is capped at 60 characters. For example, 58 characters plus a space plus
        ' "Alfa" makes 63, cut back to 60. The box is set again below so it shows the cut value.
        If Len(PD_Descrizione) > 60 Then PD_Descrizione = Mid(PD_Descrizione, 1, 60)
        BPLCampoDes.Text = PD_Descrizione
        BPLRef_Nr.Enabled = True
        BPLRef_Nr.Focus()
    End Sub

    Private Sub BPLCampoDes_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLCampoDes.Enter
        With BPLCampoDes
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same append-and-trim logic as the list selection, applied to typed text on Enter or Tab.
    ''' When IsNt reports the text, the handler stops and does not move on to BPLRef_Nr.
    ''' </summary>
    Private Sub BPLCampoDes_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLCampoDes.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            If IsNt(BPLCampoDes.Text) Then Exit Sub
            PD_Descrizione = BPLCampoDes.Text 'aggiorno variabile
            If Not PD_Descrizione Like "*" & BPLDcContatti.Text & "*" Then
                PD_Descrizione = PD_Descrizione & " " & BPLDcContatti.Text
            End If
            If Len(PD_Descrizione) > 60 Then PD_Descrizione = Mid(PD_Descrizione, 1, 60)
            BPLCampoDes.Text = Mid(PD_Descrizione, 1, 60)
            BPLRef_Nr.Enabled = True
            BPLRef_Nr.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only the variable is cut here, not the text in the box. An empty description is left
    ''' untouched.
    ''' </summary>
    Private Sub BPLCampoDes_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLCampoDes.Leave
        On Error Resume Next
        'issue 1953 : taglio descrizione a 60 caratteri#
        If Len(PD_Descrizione) = 0 Then Exit Sub
        PD_Descrizione = Mid(PD_Descrizione, 1, 60)
    End Sub
    ''' <summary>
    ''' Before the currency can be chosen, a project must be set. Otherwise focus goes back to
    ''' BPLDCProgetto and nothing else runs.
    ''' </summary>
    Private Sub BPLDcValuta_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLDcValuta.Enter
        Dim Sede As Double
        '------------impostare prima il progetto
        If IsNt(PD_ProgR) Then
            BPLDCProgetto.Focus() : Exit Sub
        End If
        ' PD_SedeCom defaults to Id_SedeGlobale. It is overwritten below only when the project
        ' number is above 10000001.
        If IsNt(PD_SedeCom) Then PD_SedeCom = Id_SedeGlobale
        ' The test is strictly greater, so PD_ProgR equal to 10000001 keeps the default site.
        ' Above it, the site comes from Sede_progetto, and PD_SedeAmm gets the global default if
        ' it is still empty.
        If PD_ProgR > 10000001 Then 'so che è unex progetto : recupero le sedi in lavorazione
            Sede = Sede_progetto(PD_ProgR)
            PD_SedeCom = Sede
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
        End If
        ' Both site boxes show the city looked up from elencosedi for the ids just settled.
        BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        BPLDcValuta.Select(0, Len(BPLDcValuta.Text))
    End Sub
    ''' <summary>
    ''' Picking a currency stores its id in PD_Val. The text is set to the item's display string so
    ''' the box and the variable agree.
    ''' </summary>
    Private Sub BPLDcValuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPLDcValuta.SelectionChangeCommitted
        If BPLDcValuta.SelectedValue Is Nothing Then Exit Sub

        PD_Val = BPLDcValuta.SelectedValue
        BPLDcValuta.Text = BPLDcValuta.GetItemText(BPLDcValuta.SelectedItem)
        If Not IsNt(PD_Val) Then
            BPLEurodepositi.Enabled = True
            BPLEurodepositi.Focus()
        Else
            BPLDcValuta.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab only moves on when PD_Val already holds a value. Typed text alone never sets
    ''' PD_Val; only a committed selection does.
    ''' </summary>
    Private Sub BPLDcValuta_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLDcValuta.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            eventArgs.Handled = True
            If Not IsNt(PD_Val) Then
                BPLEurodepositi.Enabled = True
                BPLEurodepositi.Focus()
            Else
                BPLDcValuta.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' An empty report date is prefilled with the document date from BPLDatabusta.
    ''' </summary>
    Private Sub BPLDataReport_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLDataReport.Enter
        If IsNt(BPLDataReport.Text) Then BPLDataReport.Text = BPLDatabusta.Text
        With BPLDataReport
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Formatta_data rewrites the typed date and sets the flag. The code goes on to the checks only
    ''' when the flag comes back True; otherwise the text is reselected for correction.
    ''' </summary>
    Private Sub BPLDataReport_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLDataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data As String
        Dim errore As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            data = BPLDataReport.Text
            eventArgs.Handled = True
            Formatta_data(data, errore)
            If errore = True Then
                BPLDataReport.Text = data
                'ora controllo che sia congrua con il progetto inserito
                If DataValiditaProgetto(CDate(BPLDataReport.Text), PD_ProgR) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If
                'controllo anche che sia congrua con la data del documento
                '17/2/2011
                If ControllaDate(CDate(BPLDatabusta.Text), CDate(BPLDataReport.Text), PD_ProgR, 0) = False Then
                    ' Unlike the project check, a mismatch with the document date stops here and
                    ' sends the user back to BPLDatabusta. In that case the insert is not
                    ' prepared.
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    BPLDatabusta.Focus()
                    Exit Sub
                End If
                BPLFrame2.Visible = True
                ' I_PD_Adj prepares the insert only after both date checks have run. Focus then
                ' returns to the project field.
                I_PD_Adj.BPLPrepara_inserimento()
                BPLDCProgetto.Focus()
            Else
                With BPLDataReport
                    .Select(0, Len(.Text))
                End With
                BPLDataReport.Focus()
            End If
        End If

    End Sub

    Private Sub BPLEurodepositi_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLEurodepositi.Enter
        With BPLEurodepositi
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' A deposit amount must be numeric and not empty; otherwise the text is reselected and focus
    ''' stays. A valid amount is formatted, the total is recalculated, and BPLC_Personalizza chooses
    ''' the next field.
    ''' </summary>
    Private Sub BPLEurodepositi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLEurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNumeric(BPLEurodepositi.Text) Or IsNt(BPLEurodepositi.Text) Then
                With BPLEurodepositi
                    .Select(0, Len(.Text))
                End With
                BPLEurodepositi.Focus()
            Else
                ' The amount is passed through the shared ImportoConVirgola and ControllaVirgola.
                ' FormatNumber then renders it with two decimals in the current culture.
                ImportoConVirgola = BPLEurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                BPLEurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                BPLTotale_busta()
                ' With BPLC_Personalizza False the user goes to BPLIrpefLorda; with it True the
                ' user goes to the first onere row.
                If BPLC_Personalizza = False Then
                    BPLIrpefLorda.Focus() : Exit Sub
                Else
                    BPLOneri0.Focus()
                End If
            End If
        End If

    End Sub
    Private Sub BPLIrpefLorda_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLIrpefLorda.Enter
        With BPLIrpefLorda
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Unlike the deposit field, non-numeric input here does not block: it becomes "0,00" and the
    ''' user moves on to BPLDcBanca.
    ''' </summary>
    Private Sub BPLIrpefLorda_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLIrpefLorda.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLIrpefLorda.Text) Then
                'Issue #2076
                ImportoConVirgola = BPLIrpefLorda.Text
                ControllaVirgola(ImportoConVirgola)
                BPLIrpefLorda.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLIrpefLorda.Text = "0,00"
            End If
            ' These two lines make BPLEmolumentoNetto hold a two-decimal number before
            ' BPLTotale_busta reads the fields.
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()

            BPLDcBanca.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Selecting all text on entry lets a typed amount replace the old one. The other Oneri boxes
    ''' below follow the same rule.
    ''' </summary>
    Private Sub BPLOneri0_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneri0.Enter
        With BPLOneri0
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneri1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneri1.Enter
        With BPLOneri1
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneri2_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneri2.Enter
        With BPLOneri2
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneri3_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneri3.Enter
        With BPLOneri3
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneri4_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneri4.Enter
        With BPLOneri4
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Each onere box is normalised like IrpefLorda: non-numeric becomes "0,00", the net amount is
    ''' reformatted, and the total is recalculated. Focus then moves to the matching OneriOng box of
    ''' the same row.
    ''' </summary>
    Private Sub BPLOneri0_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneri0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLOneri0.Text) Then
                ImportoConVirgola = BPLOneri0.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneri0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneri0.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()

            BPLOneriOng0.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same as row 0, for row 1; on confirm the user goes to BPLOneriOng1.
    ''' </summary>
    Private Sub BPLOneri1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneri1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLOneri1.Text) Then
                ImportoConVirgola = BPLOneri1.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneri1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneri1.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()

            BPLOneriOng1.Focus()

        End If

    End Sub
    ''' <summary>
    ''' Same as row 0, for row 2; on confirm the user goes to BPLOneriOng2.
    ''' </summary>
    Private Sub BPLOneri2_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneri2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLOneri2.Text) Then
                ImportoConVirgola = BPLOneri2.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneri2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneri2.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()

            BPLOneriOng2.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same as row 0, for row 3; on confirm the user goes to BPLOneriOng3.
    ''' </summary>
    Private Sub BPLOneri3_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneri3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLOneri3.Text) Then
                ImportoConVirgola = BPLOneri3.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneri3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneri3.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()

            BPLOneriOng3.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Same as row 0, for row 4; on confirm the user goes to BPLOneriOng4.
    ''' </summary>
    Private Sub BPLOneri4_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneri4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLOneri4.Text) Then
                ImportoConVirgola = BPLOneri4.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneri4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneri4.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()

            BPLOneriOng4.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Whole-text selection on entry applies to every OneriOng box, as it does for the Oneri boxes.
    ''' </summary>
    Private Sub BPLOneriOng0_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneriOng0.Enter
        With BPLOneriOng0
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneriOng1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneriOng1.Enter
        With BPLOneriOng1
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneriOng2_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneriOng2.Enter
        With BPLOneriOng2
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneriOng3_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneriOng3.Enter
        With BPLOneriOng3
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub BPLOneriOng4_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPLOneriOng4.Enter
        With BPLOneriOng4
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' After the total is recalculated, the next row is entered only when BPLOneri1 is enabled.
    ''' Otherwise the onere rows end here and the user goes to BPLDcBanca.
    ''' </summary>
    Private Sub BPLOneriOng0_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneriOng0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPLOneriOng0.Text) Then
                ImportoConVirgola = BPLOneriOng0.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneriOng0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneriOng0.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then BPLEmolumentoNetto.Text = "0,00"
            BPLTotale_busta()
            If BPLOneri1.Enabled = True Then
                BPLOneri1.Focus()
            Else
                BPLDcBanca.Focus()
            End If
        End If

    End Sub

End Class
