' Handles the entry form for one record, moving from a chosen contact through a description, dates
' and amounts to INPS and INAIL bases, rates and totals. Choosing or confirming a contact enables
' the three frames, the combo and BPDatabusta. After that, pressing Enter or Tab in each field
' checks and formats its value, then moves focus to the next field in a fixed chain. The handlers
' share the fields PD_Contatto, PD_Descrizione, PD_IPDC_Irpef0/1/2, ImportoConVirgola and sql.
' Amounts are parsed from the text boxes with "+ 0", which Option Strict Off allows.
Option Strict Off
Option Explicit On

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

	'Qualora si cambi il contatto nella descrizione c'è il nuovo contatto ..
	' come se non bastasse devo ricreare i conti in dare avere


    Private Sub BPDcContatto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPDcContatto.SelectionChangeCommitted
        ' The event fires only when the user commits a choice. With no bound value nothing
        ' changes, so the previous contact and the enabled state stay as they were.
        If BPDcContatto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' PD_Contatto is the shared id that the KeyPress and KeyUp handlers below read back to
        ' reload the combo text.
        PD_Contatto = BPDcContatto.SelectedValue
        BPDcContatto.Text = BPDcContatto.GetItemText(BPDcContatto.SelectedItem)

        ' The accounts are loaded and the rest of the form is enabled only when a contact id is
        ' present.
        If Not IsNt(PD_Contatto) Then
            ' Irpef0 always takes the contact's FF_Irpef account, and the other two are compared
            ' against it.
            PD_IPDC_Irpef0 = FF_Irpef(PD_Contatto)
            ' Irpef1 and Irpef2 take the contact's accounts only when they differ from Irpef0.
            ' Otherwise they are cleared, and that value is what gets shown below.
            If FF_Irpef(PD_Contatto) <> FF_IrpefReg(PD_Contatto) Then
                ' For example, if FF_Irpef and FF_IrpefReg return the same id, Irpef1 becomes
                ' Nothing and BPDCIrpef1 shows whatever CaricaValore gives for Nothing.
                PD_IPDC_Irpef1 = FF_IrpefReg(PD_Contatto)
            Else
                PD_IPDC_Irpef1 = Nothing
            End If
            If FF_Irpef(PD_Contatto) <> FF_IrpefCom(PD_Contatto) Then
                PD_IPDC_Irpef2 = FF_IrpefCom(PD_Contatto)
            Else
                PD_IPDC_Irpef2 = Nothing
            End If
            'PD_IPDC_Irpef0
            BPDCIrpef0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef0)
            '                                                                                      FF_IrpefReg
            BPDCIrpef1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef1)
            '                                                                                        FF_IrpefCom
            BPDCIrpef2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef2)
            ' From here to the end of the procedure any runtime error is ignored and execution
            ' goes on with the next statement.
            On Error Resume Next


            ' Enabling the frames and the combo is what unlocks the remaining entry fields once a
            ' contact is known.
            BPFrame1.Enabled = True
            BPFrame2.Enabled = True
            BPFrame3.Enabled = True

            BPCombo1.Visible = True
            BPCombo1.Enabled = True

            BPDatabusta.Enabled = True
            ' Focus moves to BPDatabusta, the next step of the entry chain.
            BPDatabusta.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the contact. Handled stops the combo's default handling of
    ''' the key.
    ''' </summary>
    Private Sub BPDcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDcContatto.KeyPress
        Dim Rs As New ADODB.Recordset
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            ' If no contact has been picked yet, the key is swallowed and focus stays in the
            ' combo.
            If IsNt(PD_Contatto) Then
                Exit Sub
            End If

            ' The text is reloaded from nomesocietà alone, while KeyUp reloads it as NomeSocietà
            ' plus Badge.
            BPDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

            ' This repeats the enabling done on selection, but the Irpef account boxes are not
            ' reloaded here.
            On Error Resume Next
            BPFrame1.Enabled = True
            BPFrame2.Enabled = True
            BPFrame3.Enabled = True

            BPCombo1.Visible = True
            BPCombo1.Enabled = True

            BPDatabusta.Enabled = True
            BPDatabusta.Focus()
        End If
    End Sub

#Region "Pulsanti funzione"
    ''' <summary>
    ''' F3 opens the anagrafica form, F8 fills the combo with contacts matching the typed text, and
    ''' F9 fills it with all contacts of the listed types. Each key acts only when Shift is not
    ''' held.
    ''' </summary>
    Private Sub BPDcContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPDcContatto.KeyUp
        Dim Rs As New ADODB.Recordset
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            ' CARICA LA ANAGRAFICA
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Id_Fornitore and RipetiBp are set before LoadForm, so they already hold these values
            ' when that form is loaded.
            Id_Fornitore = 0
            RipetiBp = True
            LoadForm("anagrafica", True)
            ' This form hides itself after opening anagrafica.
            Hide()
            Cursor = System.Windows.Forms.Cursors.Default
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            ' The parentheses group the four IdTipoAnagrafica tests so the AND with the text
            ' filter applies to all of them.
            sql = sql & vbCrLf & " (IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 4  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 19)  "
            sql = sql & vbCrLf & " AND ( "
            ' The typed text goes through Controlla_Likestringa before being put in the LIKE
            ' pattern. It can match the name, the badge or "name badge", so typing "alf" finds any
            ' contact whose combined text contains it.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(BPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(BPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(BPDcContatto.Text) & "%' )"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            On Error Resume Next
            ' The combo shows the nomesocietà alias, which is name plus badge, and its value is
            ' idcontatto.
            CaricaCB(BPDcContatto, sql, "nomesocietà", "idcontatto")
            ' Refilling the list can change the text, so the current contact's text is restored
            ' afterwards.
            If Not IsNt(PD_Contatto) Then
                BPDcContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " Where "
            ' There is no text filter here, so the four types are joined by plain ORs.
            sql = sql & vbCrLf & " IdTipoAnagrafica = 3 "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 4  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  "
            sql = sql & vbCrLf & " Or IdTipoAnagrafica = 19  "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            On Error Resume Next
            CaricaCB(BPDcContatto, sql, "nomesocietà", "idcontatto")
            If Not IsNt(PD_Contatto) Then
                BPDcContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto)
            End If
        End If
    End Sub
#End Region


    Private Sub BPDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDcContatto.Enter
        With BPDcContatto
            ' Selecting all the text on entry lets the user's typing replace it.
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub BPDcDescr_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPDcDescr.SelectionChangeCommitted
        If BPDcDescr.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The description is cut to its first 60 characters before PD_Descrizione is shown.
        BPDcDescr.Text = Mid$(BPDcDescr.Text, 1, 60)
        ' Like with "*" on both sides tests whether the contact text is already contained. For
        ' example, "Emolumento" with contact "Alfa" becomes "Emolumento Alfa", and a second commit
        ' leaves it unchanged.
        If Not PD_Descrizione Like "*" & BPDcContatto.Text & "*" Then
            PD_Descrizione = PD_Descrizione & " " & BPDcContatto.Text
        End If
        BPDcDescr.Text = PD_Descrizione
        ' BPRef_Nr is enabled and focused as the next field.
        BPRef_Nr.Enabled = True
        BPRef_Nr.Focus()
    End Sub


    Private Sub BPDcDescr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDcDescr.Enter
        With BPDcDescr
            ' The text is rebuilt on every entry, so with contact "Alfa" and date "31/01" the box
            ' shows "Emolumento Alfa 31/01" and anything typed before is replaced.
            .Text = "Emolumento " & BPDcContatto.Text & " " & BPDatabusta.Text
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub BPDcDescr_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPDcDescr.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Tab keeps focus in the description instead of moving on.
        If KeyAscii = 9 Then
            e.Handled = True
            BPDcDescr.Focus()
            Exit Sub
        End If
        If KeyAscii = 13 Then
            e.Handled = True
            ' An empty description is ignored and focus stays put.
            If IsNt(BPDcDescr.Text) Then
                Exit Sub
            End If
            BPDcDescr.Text = Mid$(BPDcDescr.Text, 1, 60)
            If Not PD_Descrizione Like "*" & BPDcContatto.Text & "*" Then
                ' Unlike the commit handler, this appends both the contact text and the
                ' BPDatabusta text.
                PD_Descrizione = PD_Descrizione & " " & BPDcContatto.Text & " " & BPDatabusta.Text
            End If
            BPDcDescr.Text = PD_Descrizione
            BPRef_Nr.Focus()
        End If
    End Sub

    Private Sub BPDcDescr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDcDescr.Leave
        On Error Resume Next
        ' On leaving, PD_Descrizione is capped at 60 characters. An empty value is left as it is.
        If Len(PD_Descrizione) <> 0 Then
            PD_Descrizione = Mid$(PD_Descrizione, 1, 60)
        End If

    End Sub


    Private Sub BPNrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPNrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab moves focus on to BPDCBItem.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            BPDCBItem.Focus()
        End If
    End Sub


    Private Sub BPNrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPNrPr.Enter
        With BPNrPr
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub BPDataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPDataReport.Enter

        ' An empty report date defaults to the BPDatabusta text.
        If IsNt(BPDataReport.Text) Then
            BPDataReport.Text = BPDatabusta.Text
        End If
        With BPDataReport
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub BPDataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPDataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Cancella As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim s As String
            s = BPDataReport.Text
            ' Formatta_data works on the copy s. A False Cancella leaves the box unchanged with
            ' its text selected, and otherwise the box takes the value of s.
            Formatta_data(s, Cancella)
            If Cancella = False Then
                With BPDataReport
                    .Select(0, Len(.Text))
                End With
                BPDataReport.Focus()
                Exit Sub
            Else
                BPDataReport.Text = s
            End If
            ' Once the date is accepted, the three frames are shown and focus moves to
            ' BPDcProgetto.
            BPFrame1.Visible = True
            BPFrame2.Visible = True
            BPFrame3.Visible = True

            BPDcProgetto.Focus()
        End If
    End Sub


    Private Sub BPEurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPEurodepositi.Enter
        With BPEurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub BPEurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPEurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If BPEurodepositi.Text = "" Then
                With BPEurodepositi
                    .Select(0, Len(.Text))
                End With
                BPEurodepositi.Focus()
                Exit Sub
            End If
            ' OrElse short-circuits, so CDbl runs only on numeric text. Empty, non-numeric or zero
            ' amounts keep focus in the box.
            If Not IsNumeric(BPEurodepositi.Text) OrElse CDbl(BPEurodepositi.Text) = 0 Then
                With BPEurodepositi
                    .Select(0, Len(.Text))
                End With
                BPEurodepositi.Focus()
                Exit Sub
            End If
            ' The amount passes through ControllaVirgola and is shown with two decimals, then the
            ' description field is enabled as the next step.
            ImportoConVirgola = BPEurodepositi.Text
            ControllaVirgola(ImportoConVirgola)
            BPEurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
            BPDcDescr.Enabled = True
            BPDcDescr.Focus()
        End If
    End Sub

    Private Sub BPImponibileInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImponibileInail.Enter
        If IsNt(BPImponibileInail.Text) Then
            ' An empty INAIL base defaults to the gross emolument with two decimals.
            BPImponibileInail.Text = FormatNumber(BPEmolumentolordo.Text, 2)
        End If
        With BPImponibileInail
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub AlInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlInps.Enter
        With AlInps
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub AlInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlInps.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab fills an empty QuotaInps and AlInps with 1 and keeps focus on the rate.
        If KeyAscii = 9 Then
            If IsNt(QuotaInps.Text) Then
                QuotaInps.Text = 1
            End If
            If IsNt(AlInps.Text) Then
                AlInps.Text = 1
            End If
            AlInps.Focus()
            KeyAscii = 0
        End If
        ' Enter applies the same defaults, then computes TotaleInps as base times rate / 100,
        ' rounded to two decimals.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(QuotaInps.Text) Then
                QuotaInps.Text = 1
            End If
            If IsNt(AlInps.Text) Then
                AlInps.Text = 1
            End If
            ImportoConVirgola = AlInps.Text
            ControllaVirgola(ImportoConVirgola)
            AlInps.Text = FormatNumber(ImportoConVirgola, 2)
            ' For example, a base of 1000,00 at a rate of 9,19 gives 1000 * 9.19 / 100 = 91,90.
            TotaleInps.Text = FormatNumber(CStr(Math.Round(((BPImponibileInps.Text + 0) * (AlInps.Text + 0)) / 100, 2)), 2)
            QuotaInps.Focus()
            KeyAscii = 0
        End If
    End Sub


    Private Sub AlInail_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlInail.Enter
        With AlInail
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub AlInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlInail.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Tab fills an empty QuotaInail and AlInail with 1 and keeps focus on the rate.
        If KeyAscii = 9 Then
            If IsNt(QuotaInail.Text) Then
                QuotaInail.Text = 1
            End If
            If IsNt(AlInail.Text) Then
                AlInail.Text = 1
            End If
            AlInail.Focus()
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(QuotaInail.Text) Then
                QuotaInail.Text = 1
            End If
            If IsNt(AlInail.Text) Then
                AlInail.Text = 1
            End If
            ImportoConVirgola = AlInail.Text
            ControllaVirgola(ImportoConVirgola)
            ' The INAIL rate keeps three decimals, but the total is rounded to two. For example,
            ' 1500,00 at 0,400 gives 6,00.
            AlInail.Text = FormatNumber(ImportoConVirgola, 3)
            TotaleInail.Text = FormatNumber(CStr(Math.Round(((BPImponibileInail.Text + 0) * (AlInail.Text + 0)) / 100, 2)), 2)
            QuotaInail.Focus()
            KeyAscii = 0
        End If
    End Sub

    Private Sub BPImponibileInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImponibileInail.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' An empty INAIL base becomes 0 before formatting, then focus moves to AlInail.
            If IsNt(BPImponibileInail.Text) Then
                BPImponibileInail.Text = 0
            End If
            ImportoConVirgola = BPImponibileInail.Text
            ControllaVirgola(ImportoConVirgola)
            BPImponibileInail.Text = FormatNumber(ImportoConVirgola, 2)
            AlInail.Focus()
        End If
    End Sub

    Private Sub BPImponibileInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPImponibileInps.Enter
        If IsNt(BPImponibileInps.Text) Then
            BPImponibileInps.Text = FormatNumber(BPEmolumentolordo.Text, 2)
        End If
        With BPImponibileInps
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub BPImponibileInps_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPImponibileInps.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' The INAIL base is also defaulted to 0 here, so it is never left empty after the INPS
            ' base is confirmed.
            If IsNt(BPImponibileInail.Text) Then
                BPImponibileInail.Text = 0
            End If
            If IsNt(BPImponibileInps.Text) Then
                BPImponibileInps.Text = 0
            End If
            ImportoConVirgola = BPImponibileInps.Text
            ControllaVirgola(ImportoConVirgola)
            BPImponibileInps.Text = FormatNumber(ImportoConVirgola, 2)
            AlInps.Focus()
        End If
    End Sub

#Region "InailDatore"
    Private Sub BPInailDatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPInailDatore.Enter
        On Error Resume Next
        ' The employer share is recomputed on every entry as TotaleInail minus the employee share,
        ' so 6,00 and 2,00 give 4,00. Errors from non-numeric text are ignored.
        BPInailDatore.Text = FormatNumber(((TotaleInail.Text + 0) - (BPInailDipendente.Text + 0)), 2)
        With BPInailDatore
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub BPInailDatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPInailDatore.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Non-numeric text becomes 0,00. The INAIL total and the pay-slip total are then
            ' recalculated before focus moves to BPAltriFondiDipendente.
            If IsNumeric(BPInailDatore.Text) Then
                ImportoConVirgola = BPInailDatore.Text
                ControllaVirgola(ImportoConVirgola)
                BPInailDatore.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPInailDatore.Text = FormatNumber(0, 2)
            End If
            BPCalcola_Inail_Totale_1()
            BPTotale_busta()
            BPAltriFondiDipendente.Focus()
        End If
    End Sub


    Private Sub BPInailDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPInailDipendente.Enter
        ' The pay-slip total is refreshed each time this field is entered.
        BPTotale_busta()

        With BPInailDipendente
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub BPInailDipendente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPInailDipendente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(BPInailDipendente.Text) Then
                ImportoConVirgola = BPInailDipendente.Text
                ControllaVirgola(ImportoConVirgola)
                BPInailDipendente.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPInailDipendente.Text = FormatNumber(0, 2)
            End If
            ' The totals are recalculated first, and then the employer share is derived from the
            ' difference before focus moves to it.
            BPCalcola_Inail_Totale()
            BPTotale_busta()
            If IsNt(BPImponibileInail.Text) Then
                ' The literal uses a comma decimal separator, matching the amounts produced
                ' elsewhere in the form.
                BPImponibileInail.Text = "0,00"
            End If
            If IsNt(BPInailDipendente.Text) Then
                BPInailDipendente.Text = "0,00"
            End If

            BPInailDatore.Text = FormatNumber(CStr(Math.Round((TotaleInail.Text + 0) - (BPInailDipendente.Text + 0), 2)), 2)
            BPInailDatore.Focus()
        End If
    End Sub
#End Region

    Private Sub QuotaInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaInps.Enter
        With QuotaInps
            ' Selecting the whole quota lets a new value replace it.
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
