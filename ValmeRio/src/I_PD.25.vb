' Drives keyboard navigation and validation for a form's office, date, project and account fields,
' moving focus to the next field when Enter or Tab is pressed. Dates are normalised through
' Formatta_data and checked against the chosen project and Id_SedeGlobale with ControllaDate, and
' the second date is also copied into ICPDataFattura. Project and account drop-downs are filled by
' building SQL text into the shared sql variable and passing it to CaricaCB, then CaricaValore
' restores the visible label from the id held in PD_ProgR or PD_Conto. Values such as PD_ProgR,
' Val_Data and valida are shared between handlers, so the project should be chosen before the
' dates are entered. Option Strict Off is what lets the option handlers read eventSender.Checked
' late-bound.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic


Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form



    Private Sub SIDcSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SIDcSedeAmm.KeyPress
        ' Only Enter (13) and Tab (9) act as "confirm"; every other key passes through untouched
        ' to the box.
        If Asc(eventArgs.KeyChar) <> 13 And Asc(eventArgs.KeyChar) <> 9 Then Exit Sub
        ' Marking the key handled stops the Enter or Tab from being processed again by the control
        ' after focus is moved by hand.
        eventArgs.Handled = True

        ' Focus stays on the office box while IsNt reports that PD_SedeAmm has no value, so the
        ' user cannot skip past it.
        If IsNt(PD_SedeAmm) Then Exit Sub

        SIDCBItem.Focus()
    End Sub


    Private Sub SIData_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIData.Enter

        ' Dates are checked against a project later, so entering the date box without a project
        ' sends the user back to the project selector first.
        If IsNt(PD_ProgR) Then
            SIDcProgetto.Focus()
            Exit Sub
        End If
        ' An empty box is prefilled with today's date, converted to text in the current culture's
        ' format.
        If IsNt(SIData.Text) Then SIData.Text = VB.DateAndTime.Today
        With SIData
            ' Selecting the whole text lets the next keystroke replace the date instead of
            ' inserting into it.
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub SIData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SIData.KeyPress
        Dim Dataprosquesta, Dataaquesta As Date
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' The date is validated only on Enter or Tab. Unlike the report date handler, this one
        ' does not mark the key handled.
        If KeyAscii <> 13 And KeyAscii <> 9 Then Exit Sub

        If Not IsNt(SIData.Text) Then
            ' Val_Data and valida are read after Formatta_data returns, and the reformatted
            ' Val_Data is written back into the box, so the call is expected to set both.
            Val_Data = SIData.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With SIData
                    .Select(0, Len(.Text))
                End With
                SIData.Focus()
            Else
                SIData.Text = Val_Data
            End If
        Else
            SIData.Focus()
        End If

        ' This second guard runs whichever branch was taken above, so empty text or anything
        ' IsDate rejects stops here with focus kept on the box.
        If IsDate(SIData.Text) = False Then
            SIData.Focus()
            Exit Sub
        End If

        ' Start and end are given the same date, so ControllaDate checks this single day for the
        ' current project and global office.
        Dataprosquesta = SIData.Text
        Dataaquesta = SIData.Text

        If ControllaDate(Dataprosquesta, Dataaquesta, PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            SIData.Focus()
            Exit Sub
        End If


        SIData_report.Focus()


    End Sub


    Private Sub SIData_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIData_report.Enter
        ' The CDate calls below may raise on bad text. Errors are suppressed for the whole
        ' handler.
        On Error Resume Next
        With SIData_report
            .Select(0, Len(.Text))
        End With
        ' The report date depends on the first date, so an invalid first date sends focus back
        ' there before anything else.
        If IsDate(SIData.Text) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            SIData.Focus()
            Exit Sub
        End If
        '~~ data precedente non valida
        If IsDate(SIData_report.Text) = False Or (CDate(SIData_report.Text) = CDate(CStr(VB.DateAndTime.Today))) Then SIData_report.Text = SIData.Text
        With SIData_report
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub SIData_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SIData_report.KeyPress
        Dim DataprosquestaT, DataaquestaT As Date
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii <> 13 And KeyAscii <> 9 Then Exit Sub
        ' Entering the report date consumes the key and finishes the date pair.
        eventArgs.Handled = True

        Val_Data = SIData_report.Text
        Formatta_data(Val_Data, valida)
        ' If the text cannot be formatted, the handler leaves early, so neither ICPDataFattura nor
        ' the range check is touched.
        If valida = False Then
            With SIData_report
                .Select(0, Len(.Text))
            End With

            SIData_report.Focus()
            Exit Sub
        Else
            SIData_report.Text = Val_Data
            ' The invoice date field mirrors the normalised report date, so both always show the
            ' same formatted text after a valid entry.
            ICPDataFattura.Text = Val_Data
            ' The range check needs a project. Without one, the date is accepted as formatted and
            ' focus moves on.
            If IsNt(PD_ProgR) = False Then
                '~~> inizio data provvisoria
                DataprosquestaT = SIData.Text
                DataaquestaT = SIData_report.Text
                ' SIData is the start and SIData_report the end of the range. On failure, focus
                ' goes back to the first date rather than this one.
                If ControllaDate(DataprosquestaT, DataaquestaT, PD_ProgR, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    SIData.Focus()
                    Exit Sub
                End If

            End If
        End If

        ICPDCBItem.Focus()


    End Sub


    Private Sub SIDcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SIDcProgetto.KeyUp
        ' Shift is a Boolean compared with 0, so F8 acts only when Shift is not held. F8 searches
        ' project titles containing the typed text and skips closed projects (chiuso 0 or NULL).
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before being placed inside the
            ' LIKE '%...%' pattern.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((SIDcProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(SIDcProgetto, sql, "TitoloBreve", "id")

            ' From here on, errors in the rest of the handler are ignored, including a failed
            ' title lookup for PD_ProgR.
            On Error Resume Next
            SIDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With SIDcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 lists every project ordered by title, closed ones included, ignoring what was typed.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(SIDcProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next
            ' The list was just reloaded, so the label of the current PD_ProgR is put back and
            ' selected.
            SIDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With SIDcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub


    Private Sub SIDcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIDcProgetto.Leave
        ' Only a real project id above 10000001 changes the office. PD_SedeCom is taken from the
        ' project, and its city is shown in SIDcSede.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
            SIDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        End If


        ' The item list is reloaded on every exit from the project box, whether or not the office
        ' changed.
        SICaricaDcBitem()
    End Sub


    Private Sub SIOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIOption10.Click
        ' The three options behave as one exclusive group: checking one clears the other two and
        ' reloads the item list for the new mode.
        If eventSender.Checked Then
            SIOption11.Checked = False
            SIOption12.Checked = False
            SICaricaDcBitem()
        End If
    End Sub


    Private Sub SIOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIOption11.Click
        If eventSender.Checked Then
            SIOption10.Checked = False
            SIOption12.Checked = False
            SICaricaDcBitem()
        End If
    End Sub


    Private Sub SIOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SIOption12.Click
        If eventSender.Checked Then
            SIOption10.Checked = False
            SIOption11.Checked = False
            SICaricaDcBitem()
        End If
    End Sub


    ''' <summary>
    ''' Clears the selected account and contact, both their ids (set to 0) and their visible text,
    ''' ready for a new entry.
    ''' </summary>
    Private Sub SICPrepara_inserimento()

        PD_ContoCp = 0
        PD_ContattoCp = 0
        SIDCBItem.Text = ""
        SIDcContatto.Text = ""
    End Sub

    Private Sub ICPCaricaDcBitem()


        ' The checked option picks one of four queries. Option 12 and the fallback list accounts
        ' of project 10000001 plus the current project. Options 10 and 11 list only the current
        ' project, or 10000001 when none is set. Option 10 labels and sorts by report code first;
        ' the others use name first.
        If ICPOption12.Checked Then
            '~~ conti del fornitore e del progetto sede comptapile e non
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            ' The current project is added with OR only when set, so an empty PD_ProgR never
            ' leaves "idprogetto =" without a value.
            If IsNt((PD_ProgR)) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' Accounts whose report code ends in ".0" are dropped from every branch.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("

            ' The first three excluded ids are always added. Each later one is appended only when
            ' IsNt says it has a value, so an absent id adds no dangling "or idconto =". With ids
            ' 5, 7 and 9 alone, the clause reads NOT( idconto = 5 OR idconto = 7 or idconto = 9 ).
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            If ICPOption10.Checked Then
                '~~ conti del fornitore e del progetto sede comptapile e non
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt((PD_ProgR)) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    ' PD_ProgR is appended directly after "idprogetto =  ", for example giving
                    ' "idprogetto =  10000042" for that id.
                    sql = sql & PD_ProgR
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " and NOT("

                sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                If ICPOption11.Checked Then
                    '~~ conti del fornitore e del progetto sede comptapile e non
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "

                    If IsNt((PD_ProgR)) Then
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
                    If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()

                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    '~~ conti del fornitore e del progetto sede comptapile e non
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    If IsNt((PD_ProgR)) = False Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and NOT("

                    sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                    sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                    sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                    If IsNt(Id_ContoIntroiti) = False Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    If IsNt(F_DareIntroitiDonor) = False Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    If IsNt(F_AvereIntroitiDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    If IsNt(F_AvereIntroitiLocoDonor) = False Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    If IsNt(F_ContoTransfersDaLoco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    If IsNt(F_ContoInviiDaloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    If IsNt(F_ContoInviiTraloco) = False Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If

        ' The combo shows the composed NomeConto alias and keeps idconto as each row's value.
        CaricaCB(ICPDCBItem, sql, "NomeConto", "idconto")
        On Error Resume Next
        ' The label for PD_Conto is rebuilt as name then report code. Errors from this lookup are
        ' ignored, so the list stays loaded even when it fails.
        ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
    End Sub

End Class
