' Event handlers for one data-entry section of the I_PD form, covering a creditor/contact combo,
' an account combo, a project combo and a site combo, all of which share module-level state
' (PD_ContattoCp, PD_ContoCp, PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_Val, P_BadgeOri, Id_Badge and
' the sql buffer). In each combo, F8 builds a LIKE query from the typed text, fills the list
' through CaricaCB, then uses CaricaValore to reset the text to the value already stored. Delete
' clears the stored id. Picking a project scopes the account query, and picking an account decides
' whether focus goes to the creditor field or skips it. Focus moves in order: project, then site,
' then administrative site or account, then creditor or SAData.
Option Strict Off
Option Explicit On

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    Private Sub SADCCreditore_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SADCCreditore.KeyUp
        ' Shift is compared with 0, which under Option Strict Off means the key was pressed
        ' without Shift; every key branch in this file uses the same test.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Id_Fornitore and RipetiSA are set before LoadForm runs, so the form opened by the
            ' name "anagrafica" already sees these values; this form is then hidden rather than
            ' closed.
            Id_Fornitore = 0
            RipetiSA = True
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text is matched in three ways: against the company name, against the
            ' badge, or against the combined "name badge" string. A match on any of them lists the
            ' contact, so typing part of both name and badge still finds it.
            sql = sql & vbCrLf & " nomesocietà like '%" & ModuliUniversali.Controlla_Likestringa(SADCCreditore.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & ModuliUniversali.Controlla_Likestringa(SADCCreditore.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & ModuliUniversali.Controlla_Likestringa(SADCCreditore.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB(SADCCreditore, sql, "NomeSocieta", "IdContatto")

            ' From here to the end of the procedure, runtime errors are skipped. This also covers
            ' the Delete branch below.
            On Error Resume Next
            ' After the list is reloaded, the text is reset to the contact stored in
            ' PD_ContattoCp, so the search text does not stay in the box as if it were a
            ' selection.
            SADCCreditore.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            On Error Resume Next
            ' Delete clears the contact id, the original badge and the badge id together, so that
            ' no stale badge stays linked to an empty creditor.
            PD_ContattoCp = 0
            P_BadgeOri = ""
            Id_Badge = 0
            SADCCreditore.Text = ""
        End If
    End Sub
	Private Sub SADCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)  Handles SADCBItem.SelectionChangeCommitted
        If SADCBItem.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
		' Under Option Strict Off, SelectedValue is converted late to the type of PD_ContoCp.
		PD_ContoCp = SADCBItem.SelectedValue
		SADCBItem.Text = SADCBItem.GetItemText(SADCBItem.SelectedItem)
		If Not IsNt(PD_ContoCp) Then
			' If the chosen account needs neither a badge nor a contact, the creditor data is
			' cleared and focus skips to SAData. In every other case, including when IsNt holds
			' for PD_ContoCp, focus moves on to the creditor combo.
			If Not F_UsaBadge(PD_ContoCp) And Not F_UsaContatto(PD_ContoCp) Then
				PD_ContattoCp = 0
				P_BadgeOri = ""
				SADCCreditore.Text = ""
                ' Only this mouse/list path enables ScdDCBItem. The Enter/Tab path in KeyPress
                ' does the same routing without enabling it.
                ScdDCBItem.Enabled = True
                SAData.Focus()
				Exit Sub
			End If
		End If
		SADCCreditore.Focus()
	End Sub
	Private Sub SADCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SADCBItem.Enter
		On Error Resume Next
		With SADCBItem
			' Selecting all the text on entry means the next keystroke replaces the old text,
			' ready for an F8 search.
			.Select(0, Len(SADCBItem.Text))
		End With
	End Sub
	Private Sub SADCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SADCBItem.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter (13) and Tab (9) are marked handled so the character is not added to the text.
		' They then route focus from the account already stored, not from the text typed.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			On Error Resume Next
			If Not IsNt(PD_ContoCp) Then
				If Not F_UsaBadge(PD_ContoCp) And Not F_UsaContatto(PD_ContoCp) Then
					PD_ContattoCp = 0
					P_BadgeOri = ""
					SADCCreditore.Text = ""
					SAData.Focus()
					Exit Sub
				End If
			End If
			SADCCreditore.Focus()
		End If
	End Sub
    Private Sub SADCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SADCBItem.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            On Error Resume Next
            PD_ContoCp = 0
            SADCBItem.Text = ""
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            ' SAOption10 sets the display order. Unchecked gives "name code", checked gives "code
            ' name", and the ORDER BY below follows the same choice.
            If Not SAOption10.Checked Then
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            Else
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            End If
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            ' Accounts of project 10000001 are always offered. Accounts of the selected project
            ' are added only when IsNt does not hold for PD_ProgR. For example, PD_ProgR = 25
            ' gives ((idprogetto = 10000001) or (idprogetto = 25)).
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' Accounts whose report code ends in ".0" are left out of the list.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("

            ' The first three helper accounts are always excluded. Each later one is added to the
            ' NOT(...) list only when IsNt does not hold for its value, so the OR chain never gets
            ' an empty operand.
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNt(F_ContoInviiTraloco()) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            ' The search text is matched against the name, the report code, or the combined "name
            ' code" string.
            sql = sql & vbCrLf & " AND (nomeconto like '%" & ModuliUniversali.Controlla_Likestringa(SADCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or Contoreport like '%" & ModuliUniversali.Controlla_Likestringa(SADCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & ModuliUniversali.Controlla_Likestringa(SADCBItem.Text) & "%' )"
            If Not SAOption10.Checked Then
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport  "
            Else
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            End If
            CaricaCB(SADCBItem, sql, "NomeConto", "idconto")
            On Error Resume Next
            ' The text is rebuilt as "name code" whatever SAOption10 says, so with the option
            ' checked the restored text can differ from the order used in the list.
            SADCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        End If
        ' F9 uses the same filter as F8, but always sorts by name then code and ignores
        ' SAOption10.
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
            If Not IsNt(Id_ContoIntroiti()) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNt(F_AvereIntroitiLocoDonor()) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNt(F_ContoInviiTraloco()) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " AND (nomeconto like '%" & ModuliUniversali.Controlla_Likestringa(SADCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or Contoreport like '%" & ModuliUniversali.Controlla_Likestringa(SADCBItem.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & ModuliUniversali.Controlla_Likestringa(SADCBItem.Text) & "%' )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            CaricaCB(SADCBItem, sql, "NomeConto", "idconto")
            On Error Resume Next
            SADCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        End If
    End Sub
    Private Sub SADCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SADCBItem.Leave
        If Not IsNt(PD_ContoCp) Then
            Dim UsaBadge As Boolean
            UsaBadge = F_UsaBadge(PD_ContoCp)
            If UsaBadge Then
                ' For badge accounts, the stored contact becomes the badge id, and its badge code
                ' is read through F_Badge before the creditor text is filled.
                If Not IsNt(PD_ContattoCp) Then
                    Id_Badge = PD_ContattoCp
                    P_BadgeOri = F_Badge(Id_Badge)
                End If
                ' The creditor text is found by a LIKE match on the badge code, not by the contact
                ' id.
                If Not IsNt(P_BadgeOri) Then SADCCreditore.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
            End If
        End If
        If Not IsNt(PD_ContoCp) Then
            ' When an account is set, focus always goes to SAData. Creditor data is cleared first
            ' only for accounts that need neither a badge nor a contact.
            If Not F_UsaBadge(PD_ContoCp) And Not F_UsaContatto(PD_ContoCp) Then
                PD_ContattoCp = 0
                P_BadgeOri = ""
                SADCCreditore.Text = ""
            End If
            SAData.Focus()
        Else
            ' With no account stored, the creditor combo is enabled and takes focus.
            SADCCreditore.Enabled = True
            SADCCreditore.Focus()
        End If
    End Sub
    Private Sub SADcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SADcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			' Enter/Tab moves on to the site combo only once a project is stored; otherwise focus
			' stays here.
			If Not IsNt(PD_ProgR) Then
				SADcComp.Focus()
			End If
		End If
	End Sub
    Private Sub SADcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SADcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " titolobreve like '%" & ModuliUniversali.Controlla_Likestringa((SADcProgetto.Text)) & "%' "
            ' F8 lists only projects whose chiuso flag is 0 or null. F9 below lists every project,
            ' closed ones included, with no text filter.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(SADcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            SADcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With SADcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(SADcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            SADcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With SADcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub
	Private Sub SADcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)  Handles SADcProgetto.Leave
		' The account list is reloaded through SaCaricaDcBitem only when a project is stored.
		If IsNt(PD_ProgR) Then Exit Sub

		SaCaricaDcBitem()

	End Sub
    Private Sub SADcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)  Handles SADcProgetto.SelectionChangeCommitted
        If SADcProgetto.SelectedValue Is Nothing Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.Default
        PD_ProgR = SADcProgetto.SelectedValue
        SADcProgetto.Text = SADcProgetto.GetItemText(SADcProgetto.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Both branches reload the currency list. Only projects other than 10000001 also set
        ' PD_SedeCom from Sede_progetto; for 10000001, PD_SedeCom keeps its previous value.
        If PD_ProgR = 10000001 Then
            sql = StringaDcValute()
            CaricaValoriControlli.CaricaCB(ScdDcValute, sql, "descrizione", "id")
        Else
            PD_SedeCom = Sede_progetto(PD_ProgR)
            sql = StringaDcValute()
            CaricaValoriControlli.CaricaCB(ScdDcValute, sql, "descrizione", "id")
        End If
        ' The administrative site and the currency default to the global site and that site's
        ' currency only when they are still unset, so values chosen earlier are kept.
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
        If IsNt(PD_Val) Then PD_Val = F_IdValutaSede(Id_SedeGlobale)

        ' All four combo texts are refreshed from the stored ids, so each box shows the text
        ' stored for its id rather than any partial typed text.
        SAComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        SADcComp.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        ScdDcValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        SADcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        SADcComp.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	Private Sub SADcProgetto_Enter(ByVal sender As Object, ByVal e As System.EventArgs)  Handles SADcProgetto.Enter
		' Entering the project combo first calls I_PD_Adj.ViewTabPage8, then selects all the text
		' for replacement.
		I_PD_Adj.ViewTabPage8()
		With SADcProgetto
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub SADcComp_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)  Handles SADcComp.SelectionChangeCommitted
        If SADcComp.SelectedValue Is Nothing Then Exit Sub

        ' Only the competence site is taken from the selection. The administrative site text is
        ' just refreshed from PD_SedeAmm.
        PD_SedeCom = SADcComp.SelectedValue
        SADcComp.Text = SADcComp.GetItemText(SADcComp.SelectedItem)

		SAComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		' When UsaSedeAmm is set, focus goes to the administrative site combo; otherwise it goes
		' straight to the account combo.
		If UsaSedeAmm Then
			SAComboSedeAmm.Focus()
		Else
			SADCBItem.Focus()
		End If
	End Sub
End Class
