' Event handlers of a Windows Forms entry form that tie together an account combo box
' (ICPDCBItem), a contact combo box (ICPDcContatto), an invoice date box and three option buttons.
' They share form-level state: PD_Conto, PD_Contatto, PD_ContoCp, PD_ProgR, Id_Badge and N_Badge.
' Picking or typing an account sets PD_Conto. Leaving either combo writes a two-decimal balance
' from GestisciBudgetTmp.Speso_budget into ICPSaldo1 and rebuilds captions with CaricaValore.
' F_UsaBadge and F_UsaContatto on the account decide whether focus goes to the contact box or
' skips to ICPDescription. F8 and F9 reload the account list with SQL filtered on the typed text.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when focus leaves the contact box. It refreshes the balance, syncs the badge values,
    ''' and fills in a missing account from the chosen contact. Every path that changes state ends
    ''' with Exit Sub, so only one of the branches below acts.
    ''' </summary>
    Private Sub ICPDcContatto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDcContatto.Leave

        ' The balance is shown only when IsNt does not hold for PD_ContoCp. Speso_budget gets the
        ' contact alone when one is set. Otherwise it gets a zero contact plus the PD_ContoCp and
        ' PD_ProgR pair.
        If Not IsNt(PD_ContoCp) Then
            If Not IsNt(PD_Contatto) Then
                ICPSaldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(PD_Contatto, 0, 0), 2)
            Else
                ICPSaldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(0, PD_ContoCp, PD_ProgR), 2)
            End If
        End If

        If Not IsNt(PD_Conto) Then
            ' For a badge account, the contact id doubles as the badge id, and F_Badge supplies
            ' the badge text kept in N_Badge.
            If F_UsaBadge(PD_Conto) Then
                If Not IsNt(PD_Contatto) Then
                    Id_Badge = PD_Contatto
                    N_Badge = F_Badge(Id_Badge)
                End If


                ' Both captions are re-read from the database in the same "name badge" and "name
                ' report code" forms used when the lists are loaded by ICPDCBItem_Leave and the F8
                ' query.
                ICPDcContatto.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", PD_Contatto)

                ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                Exit Sub
            End If
        Else
            If Not IsNt(PD_Contatto) Then
                ' With no account yet but a contact chosen, IdContoRiLeggi derives the account
                ' from the contact. The account caption and, if an account resulted, the balance
                ' are then refreshed.
                PD_Conto = IdContoRiLeggi(PD_Contatto)
                ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                If Not IsNt(PD_Conto) Then
                    If Not IsNt(PD_Contatto) Then
                        ICPSaldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(PD_Contatto, 0, 0), 2)
                    Else
                        ICPSaldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(0, PD_ContoCp, PD_ProgR), 2)
                    End If
                End If
                Exit Sub
            Else
                If Not IsNt(PD_Conto) Then
                    If Not F_UsaBadge(PD_Conto) And Not F_UsaContatto(PD_Conto) Then
                        Id_Badge = 0
                        PD_Contatto = 0
                        N_Badge = ""
                        ICPDcContatto.Text = ""
                    End If
                End If
                ' Selects the whole text so that the next typing in the box replaces it instead of
                ' appending.
                With ICPDcContatto
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entering the date box selects all its text so a new date overwrites the old one.
    ''' </summary>
    Private Sub ICPDataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDataFattura.Enter
        With ICPDataFattura
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter (13) and Tab (9) are marked handled so the key does not reach the control's default
    ''' handling. The typed text is then passed to Formatta_data along with the errore flag.
    ''' </summary>
    Private Sub ICPDataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ICPDataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim errore As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim testoData As String = ICPDataFattura.Text
            Formatta_data(testoData, errore)
            ' VB's And evaluates both sides. With no error and an invoice number present, focus
            ' stays and the text is selected. With no error and no number, focus just stays. On
            ' error, testoData is written back and focus moves to ICPRef_Nr.
            If Not errore And Not IsNt(ICPNumeroFattura.Text) Then
                ICPDataFattura.Focus()
                With ICPDataFattura
                    .Select(0, Len(.Text))
                End With
            ElseIf Not errore Then
                ICPDataFattura.Focus()
            Else
                ICPDataFattura.Text = testoData
                ICPRef_Nr.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three options are kept mutually exclusive by hand: the clicked one, if checked, clears
    ''' the other two and reloads the account list through ICPCaricaDcBitem. eventSender.Checked is
    ''' resolved late-bound, which Option Strict Off permits.
    ''' </summary>
    Private Sub ICPOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPOption10.Click
        If eventSender.Checked Then
            ICPOption11.Checked = False
            ICPOption12.Checked = False
            ICPCaricaDcBitem()
        End If
    End Sub

    Private Sub ICPOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPOption11.Click
        If eventSender.Checked Then
            ICPOption10.Checked = False
            ICPOption12.Checked = False
            ICPCaricaDcBitem()
        End If
    End Sub

    Private Sub ICPOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPOption12.Click
        If eventSender.Checked Then
            ICPOption10.Checked = False
            ICPOption11.Checked = False
            ICPCaricaDcBitem()
        End If
    End Sub

    ''' <summary>
    ''' On Enter or Tab, an account that uses neither badges nor contacts clears all contact and
    ''' badge state and sends focus straight to ICPDescription. Any other case, including no
    ''' account, moves focus to the contact box.
    ''' </summary>
    Private Sub ICPDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ICPDCBItem.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNt(PD_Conto) Then
                If Not F_UsaBadge(PD_Conto) And Not F_UsaContatto(PD_Conto) Then
                    Id_Badge = 0
                    PD_Contatto = 0
                    N_Badge = ""
                    ICPDcContatto.Text = ""
                    ICPDescription.Focus()
                    Exit Sub
                End If
            End If
            ICPDcContatto.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Account entry requires both SIData and SIData_report to pass IsDate. The first one that
    ''' fails shows the message and gets focus back, and the text is left unselected.
    ''' </summary>
    Private Sub ICPDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDCBItem.Enter
        If Not IsDate(SIData.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            SIData.Focus()
            Exit Sub
        End If

        If Not IsDate(SIData_report.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            SIData_report.Focus()
            Exit Sub
        End If

        With ICPDCBItem
            .Select(0, Len(ICPDCBItem.Text))
        End With
    End Sub

    ''' <summary>
    ''' Fires only when the user commits a choice. A Nothing value is ignored, leaving PD_Conto
    ''' unchanged. SelectedValue is converted late-bound into PD_Conto, and the caption is reset to
    ''' the item's display text.
    ''' </summary>
    Private Sub ICPDCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ICPDCBItem.SelectionChangeCommitted
        If ICPDCBItem.SelectedValue Is Nothing Then

        Else
            PD_Conto = ICPDCBItem.SelectedValue
            ICPDCBItem.Text = ICPDCBItem.GetItemText(ICPDCBItem.SelectedItem)
            If Not IsNt(PD_Conto) Then
                ' Same rule as the KeyPress handler. Otherwise the contact box is enabled here
                ' before getting focus, since a contact may now be needed.
                If Not F_UsaBadge(PD_Conto) And Not F_UsaContatto(PD_Conto) Then
                    Id_Badge = 0
                    PD_Contatto = 0
                    N_Badge = ""
                    ICPDcContatto.Text = ""
                    ICPDescription.Focus()
                    Exit Sub
                End If
            End If
            ICPDcContatto.Enabled = True
            ICPDcContatto.Focus()


        End If
    End Sub

    ''' <summary>
    ''' Shift = 0 compares the Boolean Shift to zero under Option Strict Off, so it is true only
    ''' when Shift is not held. Delete then clears PD_Conto, and F8/F9 rebuild the list.
    ''' </summary>
    Private Sub ICPDCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ICPDCBItem.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            PD_Conto = 0
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            ' The display column follows SAOption10: name then report code normally, report code
            ' then name when it is checked. The alias NomeConto is what CaricaCB shows.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            If Not SAOption10.Checked Then
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            Else
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            End If
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            ' Accounts come from the fixed project id in the query, plus PD_ProgR when IsNt does
            ' not hold for it. Report codes ending in ".0" are dropped.
            sql = sql & vbCrLf & " (idprogetto = 10000001) "


            If Not IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If


            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("

            ' Three account ids are always excluded. Each of the others is added to the NOT list
            ' only when IsNt does not hold for it, so no unset id enters the query.
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If

            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If

            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNt(F_ContoInviiDaloco) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If

            sql = sql & vbCrLf & ") "
            ' The typed text, passed through Controlla_Likestringa, is wrapped in % on both sides.
            ' For example, typing "aff" matches any account whose name, report code or "name code"
            ' string contains "aff".
            sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(ICPDCBItem.Text) & "%' "

            sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(ICPDCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(ICPDCBItem.Text) & "%' )"


            If Not SAOption10.Checked Then
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport  "
            Else
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            End If

            CaricaCB(ICPDCBItem, sql, "NomeConto", "idconto")

            ' From here to the end of the handler, run-time errors are skipped. A failing caption
            ' lookup therefore leaves the text as the reload set it, without raising.
            On Error Resume Next
            ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)

        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then


            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            If Not SAOption10.Checked Then
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            Else
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            End If
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "


            If Not IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("

            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If

            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If

            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNt(F_ContoInviiDaloco) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If

            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(ICPDCBItem.Text) & "%' "

            sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(ICPDCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(ICPDCBItem.Text) & "%' )"
            ' Unlike F8, F9 always orders by name then report code, even when SAOption10 makes the
            ' displayed text start with the report code.
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

            CaricaCB(ICPDCBItem, sql, "NomeConto", "idconto")

            On Error Resume Next
            ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)

        End If

    End Sub

    ''' <summary>
    ''' Leaving the account box shows the account's balance, using Speso_budget with a zero contact,
    ''' the account and PD_ProgR. For badge accounts, it also loads the full contact list before
    ''' restoring the captions.
    ''' </summary>
    Private Sub ICPDCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDCBItem.Leave
        If Not IsNt(PD_Conto) Then
            ICPSaldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(0, PD_Conto, PD_ProgR), 2)
            If F_UsaBadge(PD_Conto) Then
                ' The whole contacts table is loaded, with display text "company badge" and value
                ' idcontatto, so that the caption set next matches a list entry.
                CaricaCB(ICPDcContatto, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
                ' Errors in the rest of this handler are skipped from this point on, including the
                ' caption lookups and the badge read.
                On Error Resume Next
                If Not IsNt(PD_Contatto) Then
                    Id_Badge = PD_Contatto
                    N_Badge = F_Badge(Id_Badge)


                    ICPDcContatto.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", PD_Contatto)
                End If

                ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                On Error Resume Next
                Exit Sub
            End If
        End If


        ' For accounts without badges, only the account caption is rebuilt. Nothing is touched
        ' when PD_Conto is unset.
        If Not IsNt(PD_Conto) Then
            If Not IsNt(PD_Conto) Then
                ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
            End If
        End If

    End Sub
End Class
