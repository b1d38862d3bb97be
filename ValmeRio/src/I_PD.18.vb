' Handles the account and creditor pickers on the I_PD form, working through shared form state:
' PD_ProgR, PD_ContoCp, PD_ContattoCp, P_BadgeOri, Id_Badge and the sql string. SaCaricaDcBitem
' builds an account query from the SAOption radio buttons, fills SADCBItem with it and shows the
' text for PD_ContoCp. Entering SADCCreditore loads contacts according to the current account.
' Committing a selection stores the contact in PD_ContattoCp. Leaving the combo derives PD_ContoCp
' back from that contact, and resets the contact when the account uses neither badge nor contact.
' Enter or Tab in the creditor combo and a committed choice both move focus to SAData.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses one of four queries, testing SAOption12, then SAOption10, then SAOption11, then the
    ''' remaining case. SAOption12 and the remaining case accept accounts of project 10000001 plus
    ''' PD_ProgR when it is set. SAOption10 and SAOption11 accept a single project: PD_ProgR, or
    ''' 10000001 when IsNt(PD_ProgR) is true. Only SAOption10 puts ContoReport first in the label
    ''' and the sort.
    ''' </summary>
    Private Sub SaCaricaDcBitem()


        If SAOption12.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(PD_ProgR) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' LIKE '%.0' drops report codes ending in ".0", so "3.0" is excluded while "3.1" and
            ' "3.10" stay.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            ' The first three excluded ids are appended unconditionally. Each later id is added as
            ' another OR term only when its function returns a value.
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti()) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If IsNt(F_DareIntroitiDonor()) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If IsNt(F_AvereIntroitiDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If IsNt(F_AvereIntroitiLocoDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If IsNt(F_ContoTransfersDaLoco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If IsNt(F_ContoInviiDaloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If IsNt(F_ContoInviiTraloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


        Else
            If SAOption10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                ' The literal goes on a new line, but PD_ProgR is concatenated directly after
                ' "idprogetto =  ". For example, 10000005 yields "idprogetto =  10000005".
                If IsNt(PD_ProgR) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & PD_ProgR
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " and NOT("
                sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                If IsNt(Id_ContoIntroiti()) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                If IsNt(F_DareIntroitiDonor()) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                If IsNt(F_AvereIntroitiDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                If IsNt(F_AvereIntroitiLocoDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                If IsNt(F_ContoTransfersDaLoco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                If IsNt(F_ContoInviiDaloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                If IsNt(F_ContoInviiTraloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                If SAOption11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(PD_ProgR) = True Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & PD_ProgR
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and NOT("
                    sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                    sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                    sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                    If IsNt(Id_ContoIntroiti()) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    If IsNt(F_DareIntroitiDonor()) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    If IsNt(F_AvereIntroitiDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    If IsNt(F_AvereIntroitiLocoDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    If IsNt(F_ContoTransfersDaLoco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    If IsNt(F_ContoInviiDaloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    If IsNt(F_ContoInviiTraloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                Else
                    ' Reached when SAOption12, SAOption10 and SAOption11 are all unchecked. It
                    ' applies the same project filter as the SAOption12 branch.
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    If IsNt(PD_ProgR) = False Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and NOT("
                    sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                    sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                    sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                    If IsNt(Id_ContoIntroiti()) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    If IsNt(F_DareIntroitiDonor()) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    If IsNt(F_AvereIntroitiDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    If IsNt(F_AvereIntroitiLocoDonor()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    If IsNt(F_ContoTransfersDaLoco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    If IsNt(F_ContoInviiDaloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    If IsNt(F_ContoInviiTraloco()) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    sql = sql & vbCrLf & ") "
                End If
            End If
        End If

        ' Every branch aliases the label as NomeConto, so the same display member works whichever
        ' concatenation order was used.
        CaricaCB(SADCBItem, sql, "NomeConto", "idconto")
        ' From here on, a runtime error is skipped instead of raised, so a failing lookup leaves
        ' the combo text unchanged.
        On Error Resume Next
        ' Re-reads the label with the same column order as the list, contoreport first only under
        ' SAOption10, so the shown text matches an item in the list.
        SADCBItem.Text = CaricaValore("conti", If(SAOption10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", PD_ContoCp)


    End Sub
    ''' <summary>
    ''' Attached to SADcComp.Enter, not to a control named SAComboSede.
    ''' </summary>
    Private Sub SAComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SADcComp.Enter


        ' Only when PD_ProgR is above 10000001 are both locations filled in from the project, with
        ' focus moved on. Otherwise the control stays focused with its text fully selected for
        ' typing.
        If PD_ProgR > 10000001.0# Then
            PD_SedeCom = Sede_progetto(PD_ProgR)

            SADcComp.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            ' An unset administrative location falls back to Identificasede.Id_SedeGlobale before
            ' its name is looked up.
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = Identificasede.Id_SedeGlobale
            SAComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            ' UsaSedeAmm decides whether the user lands on the administrative location or goes
            ' straight to the account combo.
            If UsaSedeAmm() Then
                SAComboSedeAmm.Focus()
            Else
                SADCBItem.Focus()
            End If

        Else
            With SADcComp
                SADcComp.Select(0, Len(SADcComp.Text))
            End With
        End If

    End Sub
    Private Sub SADCCreditore_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles SADCCreditore.SelectionChangeCommitted
        ' A commit without a bound value leaves PD_ContattoCp untouched.
        If SADCCreditore.SelectedValue Is Nothing Then Exit Sub
        ' Leave later reads PD_ContattoCp to recompute the account, so this assignment drives the
        ' account change.
        PD_ContattoCp = SADCCreditore.SelectedValue

        SADCCreditore.Text = SADCCreditore.GetItemText(SADCCreditore.SelectedItem)
        SAData.Focus()
    End Sub
    ''' <summary>
    ''' Rebuilds the contact list each time the combo is entered. A badge account gets the full
    ''' list. Other accounts get the list narrowed by F_IdTipo when IdContoLeggi returns True. With
    ''' no account set, the full list is used.
    ''' </summary>
    Private Sub SADCCreditore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SADCCreditore.Enter

        If IsNt(PD_ContoCp) = False Then
            If F_UsaBadge(PD_ContoCp) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
                CaricaCB(SADCCreditore, sql, "NomeSocieta", "IdContatto")
                If IsNt(PD_ContattoCp) = False Then
                    ' Copies the contact id into Id_Badge and loads its badge into P_BadgeOri, so
                    ' the LIKE lookup below can find the matching label.
                    Id_Badge = PD_ContattoCp
                    P_BadgeOri = F_Badge(Id_Badge)
                End If
                If IsNt(P_BadgeOri) = False Then
                    SADCCreditore.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
                End If

            Else
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"
                ' Whatever F_IdTipo returns is appended straight after "FROM contatti" with no
                ' separator, so it has to begin with its own spacing and keyword.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then sql = sql & F_IdTipo(PD_ContoCp)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
                CaricaCB(SADCCreditore, sql, "NomeSocieta", "IdContatto")
            End If
        Else
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
            CaricaCB(SADCCreditore, sql, "NomeSocieta", "IdContatto")
            On Error Resume Next
        End If

        ' A known contact always wins. In the badge case, this replaces the text found by the
        ' badge LIKE lookup with the label looked up by IdContatto.
        If IsNt(PD_ContattoCp) = False Then

            SADCCreditore.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
        End If

        ' Selecting all the text lets the first keystroke overwrite the current label.
        With SADCCreditore
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub SADCCreditore_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SADCCreditore.KeyPress
        ' Character codes 13 and 9 are Enter and Tab. They are consumed so the combo does not act
        ' on them, and focus goes to SAData, as after a committed selection.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            SAData.Focus()
        End If

    End Sub
    Private Sub SADCCreditore_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SADCCreditore.Leave
        ' Every step of Leave runs with runtime errors skipped.
        On Error Resume Next


        If IsNt(PD_ContoCp) = False Then


            ' For badge accounts, leaving only refreshes P_BadgeOri from the contact and exits,
            ' keeping PD_ContoCp and the item text as they were.
            If F_UsaBadge(PD_ContoCp) Then
                If IsNt(PD_ContattoCp) = False Then
                    Id_Badge = PD_ContattoCp
                    P_BadgeOri = F_Badge(Id_Badge)
                End If
                Exit Sub
            End If

        End If


        If IsNt(PD_ContattoCp) = False Then
            ' The account is re-derived from the contact. The item label is always rebuilt
            ' name-first here, whatever SAOption10 says.
            PD_ContoCp = IdContoRiLeggi(PD_ContattoCp)
            SADCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        End If
        If IsNt(PD_ContoCp) = False Then
            ' When the resulting account uses neither badge nor contact, the contact is reset to
            ' 0, the badge is reset to "", and the combo text is cleared, so no stale creditor
            ' stays attached.
            If F_UsaBadge(PD_ContoCp) = False And F_UsaContatto(PD_ContoCp) = False Then
                PD_ContattoCp = 0
                P_BadgeOri = ""
                SADCCreditore.Text = ""
            End If
        End If
    End Sub
End Class
