' Drives keyboard entry for the administrative site, two dates and an account list on this form.
' Each KeyPress handler takes Enter or Tab, checks the field and moves focus on, from SADcComp to
' SAComboSedeAmm to SADCBItem, and from SAData to SAData_report to ScdDCBItem. The Enter handlers
' send focus back to SADcProgetto until PD_ProgR is set. The handlers share state through
' PD_SedeAmm, PD_ProgR, PD_Conto, Val_Data and valida. ScdCaricaDcBitem builds a query on conti
' from whichever ScdOption is checked and loads ScdDCBItem through CaricaCB.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter or Tab (character codes 13 and 9) is consumed so the control never receives it; any
    ''' other key passes through untouched.
    ''' </summary>
    Private Sub SADcComp_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SADcComp.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            ' When IsNt is True for PD_SedeAmm, Id_SedeGlobale becomes the default site, and the
            ' combo shows its city, which CaricaValore reads from elencosedi by idsede.
            If IsNothing.IsNt(PD_SedeAmm) Then
                PD_SedeAmm = Id_SedeGlobale
                SAComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If


            ' Tested again after the default above, so a site filled in there also continues here;
            ' focus goes to the site combo only when UsaSedeAmm returns True, otherwise the combo
            ' is skipped and entry jumps to SADCBItem.
            If IsNothing.IsNt(PD_SedeAmm) = False Then
                SAComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

                If UsaSedeAmm() = True Then
                    SAComboSedeAmm.Focus()
                Else
                    SADCBItem.Focus()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fires only when the user commits a choice from the list, not on typed text, so PD_SedeAmm
    ''' follows the value of the picked item.
    ''' </summary>
    Private Sub SAComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles SAComboSedeAmm.SelectionChangeCommitted
        ' A commit with no selected value leaves PD_SedeAmm as it was.
        If SAComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        PD_SedeAmm = SAComboSedeAmm.SelectedValue
        ' GetItemText formats the item through the combo's display member, so the box shows the
        ' name rather than the id held in PD_SedeAmm.
        SAComboSedeAmm.Text = SAComboSedeAmm.GetItemText(SAComboSedeAmm.SelectedItem)

        If IsNothing.IsNt(PD_SedeAmm) = False Then
            SADCBItem.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Choosing a site needs a project: while IsNt is True for PD_ProgR, focus goes back to
    ''' SADcProgetto and nothing else happens.
    ''' </summary>
    Private Sub SAComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAComboSedeAmm.Enter
        If IsNothing.IsNt(PD_ProgR) Then
            SADcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_SedeAmm) Then
            PD_SedeAmm = Id_SedeGlobale
        End If

        ' The text is reloaded every time the combo is entered, so typed text that was never
        ' committed is replaced by the name for PD_SedeAmm.
        SAComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

        ' Selecting all the text lets the next keystroke overwrite it.
        SAComboSedeAmm.Select(0, Len(SAComboSedeAmm.Text))
    End Sub


    ''' <summary>
    ''' Enter or Tab moves on to SADCBItem only once PD_SedeAmm holds a value; otherwise the key is
    ''' swallowed and focus stays here.
    ''' </summary>
    Private Sub SAComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SAComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If IsNothing.IsNt(PD_SedeAmm) = False Then
                SADCBItem.Focus()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Like the site combo, the date box refuses entry until a project is chosen.
    ''' </summary>
    Private Sub SAData_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAData.Enter
        If IsNothing.IsNt(PD_ProgR) Then
            SADcProgetto.Focus()
            Exit Sub
        End If
        ' An empty box is prefilled with CStr(Today), so the shown format follows the current
        ' culture's short date.
        If IsNothing.IsNt(SAData.Text) Then
            SAData.Text = CStr(Today)
        End If
        With SAData
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab commits the first date: the text goes through Formatta_data, then ControllaDate
    ''' checks it against the project and site before focus moves on.
    ''' </summary>
    Private Sub SAData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SAData.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNothing.IsNt(SAData.Text) = False Then
                Val_Data = SAData.Text
                ' ScdDataFattura receives the text as typed, before formatting; SAData gets the
                ' formatted Val_Data only once valida is True.
                ScdDataFattura.Text = Val_Data


                ' After this call the code reads Val_Data as the formatted date and valida as the
                ' verdict.
                Formatta_data(Val_Data, valida)
                ' On a rejected format the whole text is selected and focus kept, so the user can
                ' retype it at once.
                If valida = False Then
                    With SAData
                        .Select(0, Len(.Text))
                    End With
                    SAData.Focus()
                    Exit Sub
                End If
                SAData.Text = Val_Data
            Else
                SAData.Focus()
                Exit Sub
            End If

            ' SAData.Text is passed as both ends of the range, so ControllaDate judges this single
            ' date for PD_ProgR and Id_SedeGlobale; a False result shows S_WrongDate and keeps
            ' focus.
            If ControllaDate(SAData.Text, SAData.Text, PD_ProgR, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                SAData.Focus()
                Exit Sub
            End If
            ' Focus reaches SAData_report only after the date passes both the format check and
            ' ControllaDate.
            SAData_report.Focus()
        End If
    End Sub

    Private Sub SAData_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAData_report.Enter

        ' From here on a runtime error moves on to the next statement instead of leaving the
        ' handler.
        On Error Resume Next
        With SAData_report
            .Select(0, Len(.Text))
        End With


        ' The report date can be entered only while SAData holds text that IsDate accepts;
        ' otherwise the message is shown and focus returns to SAData.
        If IsDate(SAData.Text) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            SAData.Focus()
            Exit Sub
        End If

        ' The empty Then branch lets entry go on when DataDefinitivaLeggi returns True; False
        ' sends focus back to SAData with no message from this handler.
        If DataDefinitivaLeggi(SAData.Text) = True Then
        Else
            SAData.Focus()
            Exit Sub
        End If
        ' Today's date counts as an untouched default: if SAData holds an earlier day and this box
        ' still shows today, or holds no valid date, SAData's text is copied in.
        If IsDate(SAData_report.Text) = False Or SAData_report.Text = CStr(Today) Then
            SAData_report.Text = SAData.Text
        End If
        ' The selection is made again because the text may just have been replaced.
        With SAData_report
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab commits the report date; unlike SAData there is no empty-text branch, so an
    ''' empty box goes straight to Formatta_data and is held only if valida comes back False.
    ''' </summary>
    Private Sub SAData_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SAData_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Val_Data = SAData_report.Text


            Formatta_data(Val_Data, valida)
            If valida = False Then

                With SAData_report
                    .Select(0, Len(.Text))
                End With
                SAData_report.Focus()
                Exit Sub
            End If
            ' The formatted value overwrites both this box and ScdDataFattura, so ScdDataFattura
            ' ends up holding the report date rather than the first date.
            SAData_report.Text = Val_Data
            ScdDataFattura.Text = Val_Data

            ' The range checks run only when a project is set; without one the date is accepted
            ' once the format passes.
            If IsNothing.IsNt(PD_ProgR) = False Then
                ' Here ControllaDate receives the two dates as a range; on failure focus returns
                ' to SAData, not to this box.
                If ControllaDate(SAData.Text, SAData_report.Text, PD_ProgR, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    SAData.Focus()
                    Exit Sub
                End If

                ' DataValiditaProgetto only warns through S_NonElDate: after the message the
                ' handler goes on and the date stands.
                If DataValiditaProgetto(CDate(SAData_report.Text), PD_ProgR) = False Then
                    MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
                End If
            End If

            ' Enabled before the Focus call because a disabled control cannot take focus.
            ScdDCBItem.Enabled = True

            ScdDCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the report box while either date fails IsDate pulls focus back, to SAData first,
    ''' then to this box.
    ''' </summary>
    Private Sub SAData_report_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAData_report.Leave
        If IsDate(SAData.Text) = False Then
            SAData.Focus()
            Exit Sub
        End If

        If IsDate(SAData_report.Text) = False Then

            SAData_report.Focus()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The three options act as one exclusive group: checking one clears the other two and reloads
    ''' the account list, and a click that leaves the sender unchecked does nothing.
    ''' </summary>
    Private Sub SAOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAOption10.Click
        If eventSender.Checked Then

            SAOption11.Checked = False
            SAOption12.Checked = False

            SaCaricaDcBitem()
        End If
    End Sub

    Private Sub SAOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAOption11.Click
        If eventSender.Checked Then

            SAOption10.Checked = False
            SAOption12.Checked = False

            SaCaricaDcBitem()
        End If
    End Sub

    Private Sub SAOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SAOption12.Click
        If eventSender.Checked Then

            SAOption10.Checked = False
            SAOption11.Checked = False

            SaCaricaDcBitem()
        End If
    End Sub

    ''' <summary>
    ''' Clears the entry fields for a new record: account and contact ids go to zero, texts are
    ''' emptied, the amount controls are enabled again with "0,00" written with a comma decimal
    ''' separator, and ScdFrame1 is shown.
    ''' </summary>
    Private Sub SAPrepara_inserimento()


        ' Both the Cp pair and the plain pair of ids are zeroed, so no earlier selection carries
        ' over.
        PD_ContoCp = 0
        PD_ContattoCp = 0

        PD_Conto = 0
        PD_Contatto = 0
        SADCBItem.Text = ""
        SADCCreditore.Text = ""
        ScdDCBItem.Text = ""
        ScdDcContatto2.Text = ""
        ScdDCBItem.Text = ""
        ScdDescription.Text = ""
        ScdDcContatto2.Text = ""
        ScdDcValute.Text = ""
        ScdNr_record.Text = ""

        ScdAccount.Enabled = True
        ScdAccountE.Enabled = True
        ScdAccount.Text = "0,00"
        ScdFrame1.Visible = True
    End Sub

    ''' <summary>
    ''' Rebuilds ScdDCBItem's list from conti: the checked option decides the idprogetto filter, the
    ''' label and the ordering, while every branch drops contoreport values ending in ".0" and the
    ''' same set of special accounts.
    ''' </summary>
    Private Sub ScdCaricaDcBitem()


        ' ScdOption12, like the last branch used when no option is checked, lists accounts of
        ' idprogetto 10000001 together with those of PD_ProgR when it is set, labelled name first.
        If ScdOption12.Checked = True Then
            sql = "SELECT  "
            sql = sql & System.Environment.NewLine & " Idconto, "
            sql = sql & System.Environment.NewLine & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & System.Environment.NewLine & " FROM conti "
            sql = sql & System.Environment.NewLine & " where ("
            sql = sql & System.Environment.NewLine & " (idprogetto = 10000001) "

            ' Without a project the OR term is left out, so only the fixed idprogetto remains.
            If IsNothing.IsNt(PD_ProgR) = False Then

                sql = sql & System.Environment.NewLine & " or "
                sql = sql & System.Environment.NewLine & " (idprogetto =  " & PD_ProgR & ") "
            End If
            sql = sql & System.Environment.NewLine & " )"
            ' LIKE '%.0' matches any contoreport ending in ".0", so "4.0" is dropped while "4.1"
            ' and "4.10" stay.
            sql = sql & System.Environment.NewLine & " and not (contoreport like '%.0')"
            ' All ids below are joined by OR inside one NOT(...), so an account matching any of
            ' them is excluded; the first three are always appended.
            sql = sql & System.Environment.NewLine & " and NOT("
            sql = sql & System.Environment.NewLine & " idconto =  " & F_ContoInvii()
            sql = sql & System.Environment.NewLine & " OR idconto = " & F_ContoTransfers()
            sql = sql & System.Environment.NewLine & " or idconto = " & F_ContoPrestitiAProgetti()

            ' Each further id is appended only when IsNt is False for it.
            If IsNothing.IsNt(Id_ContoIntroiti()) = False Then
                sql = sql & System.Environment.NewLine & " or  idconto = " & Id_ContoIntroiti()
            End If
            If IsNothing.IsNt(F_DareIntroitiDonor()) = False Then
                sql = sql & System.Environment.NewLine & " or idconto = " & F_DareIntroitiDonor()
            End If
            If IsNothing.IsNt(F_AvereIntroitiDonor()) = False Then
                sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If IsNothing.IsNt(F_AvereIntroitiLocoDonor()) = False Then
                sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If
            If IsNothing.IsNt(F_ContoTransfersDaLoco()) = False Then
                sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoTransfersDaLoco()
            End If
            If IsNothing.IsNt(F_ContoInviiDaloco()) = False Then
                sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If IsNothing.IsNt(F_ContoInviiTraloco()) = False Then
                sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiTraloco()
            End If



            ' Closes the NOT group opened above.
            sql = sql & System.Environment.NewLine & ") "
            sql = sql & System.Environment.NewLine & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' ScdOption10 restricts the list to one project, PD_ProgR or else the fixed
            ' idprogetto, and puts contoreport before the name in both the label and the ordering.
            If ScdOption10.Checked = True Then

                sql = "SELECT  "
                sql = sql & System.Environment.NewLine & " Idconto, "
                sql = sql & System.Environment.NewLine & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & System.Environment.NewLine & " FROM conti "
                sql = sql & System.Environment.NewLine & " where ("
                sql = sql & System.Environment.NewLine & " idprogetto =  "

                ' The id is appended straight after "idprogetto =", so the query holds exactly one
                ' project value.
                If IsNothing.IsNt(PD_ProgR) Then
                    sql = sql & System.Environment.NewLine & " 10000001"
                Else
                    sql = sql & CStr(PD_ProgR)
                End If
                sql = sql & System.Environment.NewLine & " )"
                sql = sql & System.Environment.NewLine & " and not (contoreport like '%.0')"
                sql = sql & System.Environment.NewLine & " and NOT("
                sql = sql & System.Environment.NewLine & " idconto =  " & F_ContoInvii()
                sql = sql & System.Environment.NewLine & " OR idconto = " & F_ContoTransfers()
                sql = sql & System.Environment.NewLine & " or idconto = " & F_ContoPrestitiAProgetti()

                If IsNothing.IsNt(Id_ContoIntroiti()) = False Then
                    sql = sql & System.Environment.NewLine & " or  idconto = " & Id_ContoIntroiti()
                End If
                If IsNothing.IsNt(F_DareIntroitiDonor()) = False Then
                    sql = sql & System.Environment.NewLine & " or idconto = " & F_DareIntroitiDonor()
                End If
                If IsNothing.IsNt(F_AvereIntroitiDonor()) = False Then
                    sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiDonor()
                End If
                If IsNothing.IsNt(F_AvereIntroitiLocoDonor()) = False Then
                    sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiLocoDonor()
                End If
                If IsNothing.IsNt(F_ContoTransfersDaLoco()) = False Then
                    sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoTransfersDaLoco()
                End If
                If IsNothing.IsNt(F_ContoInviiDaloco()) = False Then
                    sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiDaloco()
                End If
                If IsNothing.IsNt(F_ContoInviiTraloco()) = False Then
                    sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiTraloco()
                End If

                sql = sql & System.Environment.NewLine & ") "
                sql = sql & System.Environment.NewLine & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                ' ScdOption11 uses the same single-project filter as ScdOption10 but keeps the
                ' name-first label and ordering.
                If ScdOption11.Checked = True Then


                    sql = "SELECT  "
                    sql = sql & System.Environment.NewLine & " Idconto, "
                    sql = sql & System.Environment.NewLine & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & System.Environment.NewLine & " FROM conti "
                    sql = sql & System.Environment.NewLine & " where ("
                    sql = sql & System.Environment.NewLine & " idprogetto =  "
                    If IsNothing.IsNt(PD_ProgR) Then
                        sql = sql & System.Environment.NewLine & " 10000001"
                    Else
                        sql = sql & CStr(PD_ProgR)
                    End If

                    sql = sql & System.Environment.NewLine & " )"
                    sql = sql & System.Environment.NewLine & " and not (contoreport like '%.0')"
                    sql = sql & System.Environment.NewLine & " and not (contoreport like '%.0')"
                    sql = sql & System.Environment.NewLine & " and NOT("
                    sql = sql & System.Environment.NewLine & " idconto =  " & F_ContoInvii()
                    sql = sql & System.Environment.NewLine & " OR idconto = " & F_ContoTransfers()
                    sql = sql & System.Environment.NewLine & " or idconto = " & F_ContoPrestitiAProgetti()

                    If IsNothing.IsNt(Id_ContoIntroiti()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & Id_ContoIntroiti()
                    End If
                    If IsNothing.IsNt(F_DareIntroitiDonor()) = False Then
                        sql = sql & System.Environment.NewLine & " or idconto = " & F_DareIntroitiDonor()
                    End If
                    If IsNothing.IsNt(F_AvereIntroitiDonor()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiDonor()
                    End If
                    If IsNothing.IsNt(F_AvereIntroitiLocoDonor()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    End If
                    If IsNothing.IsNt(F_ContoTransfersDaLoco()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoTransfersDaLoco()
                    End If
                    If IsNothing.IsNt(F_ContoInviiDaloco()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiDaloco()
                    End If
                    If IsNothing.IsNt(F_ContoInviiTraloco()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiTraloco()
                    End If

                    sql = sql & System.Environment.NewLine & ") "
                    sql = sql & System.Environment.NewLine & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    ' Reached when no option is checked; builds the same query as the ScdOption12
                    ' branch.
                    sql = "SELECT  "
                    sql = sql & System.Environment.NewLine & " Idconto, "
                    sql = sql & System.Environment.NewLine & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & System.Environment.NewLine & " FROM conti "
                    sql = sql & System.Environment.NewLine & " where ("
                    sql = sql & System.Environment.NewLine & " (idprogetto = 10000001) "

                    If IsNothing.IsNt(PD_ProgR) = False Then
                        sql = sql & System.Environment.NewLine & " or "
                        sql = sql & System.Environment.NewLine & " (idprogetto =  " & PD_ProgR & ") "
                    End If
                    sql = sql & System.Environment.NewLine & " )"
                    sql = sql & System.Environment.NewLine & " and not (contoreport like '%.0')"
                    sql = sql & System.Environment.NewLine & " and NOT("
                    sql = sql & System.Environment.NewLine & " idconto =  " & F_ContoInvii()
                    sql = sql & System.Environment.NewLine & " OR idconto = " & F_ContoTransfers()
                    sql = sql & System.Environment.NewLine & " or idconto = " & F_ContoPrestitiAProgetti()

                    If IsNothing.IsNt(Id_ContoIntroiti()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & Id_ContoIntroiti()
                    End If
                    If IsNothing.IsNt(F_DareIntroitiDonor()) = False Then
                        sql = sql & System.Environment.NewLine & " or idconto = " & F_DareIntroitiDonor()
                    End If
                    If IsNothing.IsNt(F_AvereIntroitiDonor()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiDonor()
                    End If
                    If IsNothing.IsNt(F_AvereIntroitiLocoDonor()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    End If
                    If IsNothing.IsNt(F_ContoTransfersDaLoco()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoTransfersDaLoco()
                    End If
                    If IsNothing.IsNt(F_ContoInviiDaloco()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiDaloco()
                    End If
                    If IsNothing.IsNt(F_ContoInviiTraloco()) = False Then
                        sql = sql & System.Environment.NewLine & " or  idconto = " & F_ContoInviiTraloco()
                    End If

                    sql = sql & System.Environment.NewLine & ") "
                    sql = sql & System.Environment.NewLine & " ORDER BY NomeConto + ' ' + ContoReport"

                End If

            End If
        End If
        ' CaricaCB fills the combo from the finished query, with NomeConto as the display column
        ' and idconto as the value, matching the alias every branch uses.
        CaricaCB(ScdDCBItem, sql, "NomeConto", "idconto")


        ' Errors are ignored from here to the end, so if the lookup throws, the text stays as
        ' CaricaCB left it.
        On Error Resume Next
        ' The text is rebuilt as nomeconto + ' ' + contoreport, which matches the name-first
        ' labels but not the code-first label of ScdOption10.
        ScdDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
    End Sub


End Class
