' Handles the keys and focus moves of the account list, the currency list, the description and
' invoice date fields, and the command button that checks and posts the entry. F8 and F9 in the
' account list rebuild its items from a query filtered by project, by a set of excluded accounts
' and by the typed text. Leaving the list fills the spent and budget figures and, for badge
' accounts, reloads the contact list. The command button runs its checks in a fixed order, then
' calls ScdAggiorna and prepares the next entry only when Errore stays False. Shared variables
' such as PD_Conto, PD_Contatto, PD_Val and N_Badge carry state between these handlers and those
' of the contact and amount fields.
Partial Class I_PD
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
	Private Sub ScdDCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ScdDCBItem.KeyUp
		' eventArgs.Shift is a Boolean, so comparing it with 0 is true only when Shift is not
		' held; Ctrl and Alt are not tested here. Delete clears only PD_Conto and leaves the list
		' text and any contact state as they are.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			PD_Conto = Nothing
		End If
		' F8 lists accounts matching the typed text. The displayed text puts the name first, or
		' the report code first when SAOption10 is checked, and the sort order follows the same
		' choice.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & ControlChars.CrLf & " Idconto, "
			
			If Not SAOption10.Checked Then
				sql = sql & ControlChars.CrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            Else
				sql = sql & ControlChars.CrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			End If
			
			sql = sql & ControlChars.CrLf & " FROM conti "
			sql = sql & ControlChars.CrLf & " where ("
			
			' Accounts of project 10000001 are always included; those of the current project are
			' added with OR only when PD_ProgR is set.
			sql = sql & ControlChars.CrLf & " (idprogetto = 10000001) "
			If Not IsNt(PD_ProgR) Then
				sql = sql & ControlChars.CrLf & " or "
				sql = sql & ControlChars.CrLf & " (idprogetto =  " & PD_ProgR & ") "
			End If
			sql = sql & ControlChars.CrLf & " )"
			' Report codes ending in ".0" are dropped, so "5.0" is excluded while "5.01" stays.
			sql = sql & ControlChars.CrLf & " and not (contoreport like '%.0')"
			' The three fixed accounts are always excluded. Each optional account is added to the
			' NOT list only when it is set, so an unset one never leaves "or idconto =" with no
			' value.
			sql = sql & ControlChars.CrLf & " and NOT("
			sql = sql & ControlChars.CrLf & " idconto =  " & F_ContoInvii
			sql = sql & ControlChars.CrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & ControlChars.CrLf & " or idconto = " & F_ContoPrestitiAProgetti
			
			If Not IsNt(Id_ContoIntroiti) Then sql = sql & ControlChars.CrLf & " or  idconto = " & Id_ContoIntroiti
			If Not IsNt(F_DareIntroitiDonor) Then sql = sql & ControlChars.CrLf & " or idconto = " & F_DareIntroitiDonor
			If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_AvereIntroitiDonor
			If Not IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_AvereIntroitiLocoDonor
            If Not IsNt(F_ContoTransfersDaLoco) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_ContoTransfersDaLoco
            If Not IsNt(F_ContoInviiDaloco) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_ContoInviiDaloco
			If Not IsNt(F_ContoInviiTraloco) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_ContoInviiTraloco
			
			sql = sql & ControlChars.CrLf & ") "
			
			' The typed text goes through Controlla_Likestringa before it is wrapped in %
			' wildcards. It is matched against the name, the code, or the name and code together.
			sql = sql & ControlChars.CrLf & " AND (nomeconto like '%" & Controlla_Likestringa(ScdDCBItem.Text) & "%' "
			sql = sql & ControlChars.CrLf & " or Contoreport like '%" & Controlla_Likestringa(ScdDCBItem.Text) & "%' "
			sql = sql & ControlChars.CrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(ScdDCBItem.Text) & "%' )"
            
			
			If Not SAOption10.Checked Then
				sql = sql & ControlChars.CrLf & " ORDER BY NomeConto + ' ' + ContoReport  "
            Else
				sql = sql & ControlChars.CrLf & " ORDER BY ContoReport + ' ' + NomeConto"
			End If
			CaricaCB(ScdDCBItem, sql, "NomeConto", "idconto")
			
			' From here on errors are skipped, so a failed lookup leaves the list text as it was.
			On Error Resume Next
			ScdDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
		End If
		' F9 builds the same filter as F8 and follows SAOption10 for the displayed text. It always
		' sorts by name and then code, even when the code is shown first.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "SELECT  "
			sql = sql & ControlChars.CrLf & " Idconto, "
			If Not SAOption10.Checked Then
				sql = sql & ControlChars.CrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            Else
				sql = sql & ControlChars.CrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			End If
			sql = sql & ControlChars.CrLf & " FROM conti "
			sql = sql & ControlChars.CrLf & " where ("
			
			sql = sql & ControlChars.CrLf & " (idprogetto = 10000001) "
			If Not IsNt(PD_ProgR) Then
				sql = sql & ControlChars.CrLf & " or "
				sql = sql & ControlChars.CrLf & " (idprogetto =  " & PD_ProgR & ") "
			End If
			sql = sql & ControlChars.CrLf & " )"
			sql = sql & ControlChars.CrLf & " and not (contoreport like '%.0')"
			sql = sql & ControlChars.CrLf & " and NOT("
			sql = sql & ControlChars.CrLf & " idconto =  " & F_ContoInvii
			sql = sql & ControlChars.CrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & ControlChars.CrLf & " or idconto = " & F_ContoPrestitiAProgetti
			
			If Not IsNt(Id_ContoIntroiti) Then sql = sql & ControlChars.CrLf & " or  idconto = " & Id_ContoIntroiti
			If Not IsNt(F_DareIntroitiDonor) Then sql = sql & ControlChars.CrLf & " or idconto = " & F_DareIntroitiDonor
			If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_AvereIntroitiDonor
			If Not IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_AvereIntroitiLocoDonor
            If Not IsNt(F_ContoTransfersDaLoco) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_ContoTransfersDaLoco
            If Not IsNt(F_ContoInviiDaloco) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_ContoInviiDaloco
			If Not IsNt(F_ContoInviiTraloco) Then sql = sql & ControlChars.CrLf & " or  idconto = " & F_ContoInviiTraloco
			
			sql = sql & ControlChars.CrLf & ") "
			
			sql = sql & ControlChars.CrLf & " AND (nomeconto like '%" & Controlla_Likestringa(ScdDCBItem.Text) & "%' "
			sql = sql & ControlChars.CrLf & " or Contoreport like '%" & Controlla_Likestringa(ScdDCBItem.Text) & "%' "
			sql = sql & ControlChars.CrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(ScdDCBItem.Text) & "%' )"
            
			
			sql = sql & ControlChars.CrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			CaricaCB(ScdDCBItem, sql, "NomeConto", "idconto")
			
			On Error Resume Next
			ScdDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
		End If
    End Sub
    ''' <summary>
    ''' On leaving, the spent amount is taken by account and project. The budget stays 0 unless the
    ''' account's Idmastro is 4. Badge accounts then reload every contact, derive the badge from
    ''' PD_Contatto and leave early. Other accounts only have their display text refreshed.
    ''' </summary>
    Private Sub ScdDCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDCBItem.Leave
        If Not IsNt(PD_Conto) Then
            On Error Resume Next
            ScdSaldo1.Text = FormatNumber(Speso_budget(0, PD_Conto, PD_ProgR, 0, 0), 2)
            rrcd0.Open("select * FROM conti where idconto= " & PD_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ScdS_budget.Text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then ScdS_budget.Text = FormatNumber(Valore_budget(PD_ProgR, PD_Conto), 2)
            rrcd0.Close()
            If F_UsaBadge(PD_Conto) Then
                ' The badge list is loaded without any filter by account type, unlike the list
                ' built on entry for contact accounts.
                CaricaCB(ScdDcContatto2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
                On Error Resume Next
                If Not IsNt(PD_Contatto) Then
                    Id_Badge = PD_Contatto
                    N_Badge = F_Badge(Id_Badge)
                    ScdDcContatto2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", PD_Contatto)
                End If
                ScdDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                On Error Resume Next
                Exit Sub
            End If
        End If
        If Not IsNt(PD_Conto) Then ScdDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
    End Sub
    Private Sub ScdCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdCommand1.Click
        Me.Cursor = Cursors.Default
        ' Every check below sends focus to the first missing or wrong field and exits, so one
        ' click reports only the first problem found.
        On Error Resume Next

        If IsNt(PD_ProgR) Then
            MsgBox(S_WrongData)
            SADcProgetto.Focus()
            Exit Sub
        End If
        ' Projects numbered above 10000001 take their site from F_SedeProgetto, replacing any
        ' chosen PD_SedeCom. Lower values keep the site already set.
        If PD_ProgR > 10000001 Then
            PD_SedeCom = F_SedeProgetto(PD_ProgR)
        End If

        If IsNt(PD_SedeCom) Then
            SADcComp.Focus()
            Exit Sub
        End If

        If IsNt(PD_SedeAmm) Then
            SAComboSedeAmm.Focus()
            Exit Sub
        End If


        If IsNt(PD_Conto) Then
            'Errore conto
            ScdDCBItem.Focus()
            Exit Sub
        End If
        If IsNt(PD_ContoCp) Then
            SADCBItem.Focus()
            Exit Sub
        End If
        ' An entry against itself is refused. For example, account 5 against account 5 with
        ' contacts 7 and 7 is rejected, while contacts 7 and 8 pass. The next test also rejects
        ' the same account when both contacts are empty.
        If PD_Conto = PD_ContoCp And PD_Contatto = PD_ContattoCp And Not PD_Contatto = Nothing Then
            MsgBox(S_WarnAccContraAcc)
            ScdDCBItem.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If PD_Conto = PD_ContoCp And IsNt(PD_Contatto) And IsNt(PD_ContattoCp) Then
            MsgBox(S_WarnAccContraAcc)
            ScdDCBItem.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If


        ' The contact and badge requirements are checked for the main account first and then for
        ' the counterpart, which uses PD_ContattoCp and P_BadgeOri.
        If F_UsaContatto(PD_Conto) Then
            If IsNt(PD_Contatto) Then
                ScdDcContatto2.Focus()
                Exit Sub
            End If
        End If

        If F_UsaBadge(PD_Conto) Then
            If IsNt(N_Badge) Then
                ScdDcContatto2.Focus()
                Exit Sub
            End If
        End If



        If F_UsaContatto(PD_ContoCp) Then
            If IsNt(PD_ContattoCp) Then
                SADCCreditore.Focus()
                Exit Sub
            End If
        End If

        If F_UsaBadge(PD_ContoCp) Then
            If IsNt(P_BadgeOri) Then
                SADCCreditore.Focus()
                Exit Sub
            End If
        End If



        If IsNt(PD_Val) Then
            MsgBox(S_WrongData)
            ScdDcValute.Focus()
            Exit Sub
        End If

        ' Unless ScdCheck3 is checked, the converted amount must be filled in whatever the
        ' currency.
        If Not (ScdCheck3.CheckState = System.Windows.Forms.CheckState.Checked) Then
            If IsNt(ScdAccountE.Text) Then
                MsgBox(S_WrongBalance)
                ScdAccountE.Focus()
                Exit Sub
            End If
        End If

        ' These amount rules match the stops in the amount key handlers. Both boxes empty is
        ' refused, PD_Val 1001 needs the converted amount, and values above 1001 need the amount.
        If IsNt(ScdAccount.Text) And IsNt(ScdAccountE.Text) Then
            MsgBox(S_WrongAmount, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle))
            Errore = True
            Exit Sub
        End If

        If PD_Val = 1001 And IsNt(ScdAccountE.Text) Then
            MsgBox(S_WrongAmount, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle))
            Errore = True
            Exit Sub
        End If

        If IsNt(ScdAccount.Text) And PD_Val > 1001 Then
            MsgBox(S_WrongAmount, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle))
            Errore = True
            Exit Sub
        End If


        ' CDate on both date fields runs under Resume Next, so an unreadable date lets the call go
        ' on without a converted value.
        If Not ControllaDate(CDate(SAData.Text), CDate(SAData_report.Text), PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, CType(MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MsgBoxStyle))
            SAData.Focus()
            Exit Sub
        End If

        ' A report date outside DataValiditaProgetto only asks for confirmation; answering Yes
        ' carries on to posting.
        If Not DataValiditaProgetto(CDate(SAData_report.Text), PD_ProgR) Then
            If MsgBox(S_NonElDate, CType(MsgBoxStyle.YesNo + MsgBoxStyle.Critical, MsgBoxStyle)) = MsgBoxResult.No Then Exit Sub
        End If


        ' Errore is reset so a True left from an earlier attempt cannot stop this one. If
        ' ScdAggiorna sets it, the form keeps its data and the next entry is not prepared.
        Errore = False
        ScdAggiorna()
        If Errore Then Exit Sub
        ' The record number is copied to LastNrPn before ScdPrepara_inserimento readies the form
        ' for the next entry.
        LastNrPn.Text = ScdNr_record.Text
        ScdPrepara_inserimento()
        Me.Cursor = Cursors.Default

        ViewTabPage8()
        SAData.Focus()
    End Sub
    Private Sub ScdDescription_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ScdDescription.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' PD_Descrizione is stored even when empty, but an empty description keeps focus here.
            ' Otherwise ScdRef_Nr is enabled and focus moves to the invoice number.
            PD_Descrizione = ScdDescription.Text
            If IsNt(PD_Descrizione) Then
                Exit Sub
            End If
            ScdRef_Nr.Enabled = True
            ScdNumeroFattura.Focus()
        End If
    End Sub
    Private Sub ScdDescription_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDescription.Leave
        ' Only non-empty text is stored, so clearing the box keeps the previous PD_Descrizione.
        If ScdDescription.Text <> "" And ScdDescription.Text <> "" Then PD_Descrizione = ScdDescription.Text
    End Sub
    Private Sub ScdDcValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScdDcValute.SelectionChangeCommitted
        If ScdDcValute.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Once a currency is set, empty amount boxes become 0 so the amount handlers start from a
        ' number, and both boxes are enabled.
        PD_Val = ScdDcValute.SelectedValue
        ScdDcValute.Text = ScdDcValute.GetItemText(ScdDcValute.SelectedItem)
        If Not IsNt(PD_Val) Then
            If IsNt(ScdAccount.Text) Then ScdAccount.Text = 0
            If IsNt(ScdAccountE.Text) Then ScdAccountE.Text = 0
            ScdAccount.Enabled = True
            ScdAccountE.Enabled = True
            ScdAccount.Focus()
        Else
            ScdDcValute.Focus()
        End If
    End Sub
    Private Sub ScdDcValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDcValute.Enter
        On Error Resume Next

        With ScdDcValute
            ScdDcValute.Select(0, Len(ScdDcValute.Text))
        End With
    End Sub
    Private Sub ScdDcValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ScdDcValute.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab reads PD_Val as already set by a committed selection; typing a name
            ' without committing leaves it unchanged.
            If Not IsNt(PD_Val) Then
                If IsNt(ScdAccount.Text) Then ScdAccount.Text = 0
                If IsNt(ScdAccountE.Text) Then ScdAccountE.Text = 0
                ScdAccount.Enabled = True
                ScdAccountE.Enabled = True
                ScdAccount.Focus()
            Else
                ScdDcValute.Focus()
            End If
        End If
    End Sub
    Private Sub ScdDataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDataFattura.Enter
        With ScdDataFattura
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ScdDataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ScdDataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim controllo As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim strData As String = ScdDataFattura.Text
            ' controllo is read after Formatta_data. When it is False and an invoice number
            ' exists, focus stays on the date with its text selected. When it is False with no
            ' invoice number, focus moves on. Only when it is True is the text replaced by
            ' strData.
            Formatta_data(strData, controllo)
            If Not controllo And Not IsNt(ScdNumeroFattura.Text) Then
                ScdDataFattura.Focus()
                With ScdDataFattura
                    .Select(0, Len(.Text))
                End With
            ElseIf Not controllo Then 
                ScdRef_Nr.Focus()
            Else
                ScdDataFattura.Text = strData
                ScdRef_Nr.Focus()
            End If
        End If
    End Sub
#End Region 
End Class
