' Sets or clears the spunta flag on rows of the table named by NomeTabella in response to key
' presses and combo selections, then refreshes the view through CalcolaTotali and Ridimensiona.
' Most paths first set spunta to 0 on every row and then set it to 1 on rows matching the filters
' C_ProgettoComp, C_Contatto and C_FiltraComp that IsNt does not report empty. The Data date must
' be filled before most paths run, and DataReg is checked with Formatta_data and ControllaDate
' before rows are reloaded. The handlers share values such as sql, Val_Data, valida and the three
' filter ids, none of which they declare, so each depends on values earlier handlers left behind.
Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' The scroll position and current row are saved on every key release, before any key is
        ' tested, so they are kept even when a branch exits early; if CurrentRow is Nothing, On
        ' Error Resume Next skips past that line.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
            ' Ctrl+C ends the handler here, before any Ctrl shortcut below is tested.
            If eventArgs.KeyCode = System.Windows.Forms.Keys.C And eventArgs.Control Then
                Exit Sub
            End If
            On Error Resume Next
            ' And binds tighter than Or in VB, so this reads as (Ctrl and the bracket key) or F3;
            ' F3 shows the text whether or not Ctrl is held.
            If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
                MsgBox("Ctrl+P - Chiudi progetto a zero" & vbCrLf)
            Else
                ' Ctrl+P needs a valid date in Data; otherwise focus goes back to Data and nothing
                ' is changed.
                If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.P Then
                    On Error Resume Next
                    Dim d1 As Date
                    Dim D2 As Date
                    Dim d3 As Double
                    If Not IsDate(Me.Data.Text) Then
                        Me.Data.Focus()
                        Exit Sub
                    End If
                    D2 = CDate(Me.Data.Text)
                    ' If F_DataBilancio falls in year Y, d1 is 1 January of Y+1; d1, the Data date
                    ' and a zero amount are passed to CreaViewConta before the flags are
                    ' rewritten.
                    d1 = DateSerial(Year(F_DataBilancio()) + 1, 1, 1)
                    d3 = 0
                    CreaViewConta(d1, D2, d3)
                    ' Clears spunta on every row whose idcontatto has a nonzero total of
                    ' EuroDepositi minus EuroPrelievi across the whole table. For example,
                    ' deposits of 100 and withdrawals of 60 sum to 40, so that contact is cleared,
                    ' while 100 and 100 sum to 0 and the row keeps its current flag.
                    sql = "Update " & NomeTabella
                    sql = sql & vbCrLf & " set spunta = 0 "
                    sql = sql & vbCrLf & " where exists ("
                    sql = sql & vbCrLf & " Select Sum(p.EuroDepositi - p.EuroPrelievi) as SaldoEuro from " & NomeTabella & " P "
                    sql = sql & vbCrLf & " where "
                    sql = sql & NomeTabella & ".idcontatto = p.idcontatto  "
                    sql = sql & vbCrLf & " group by p.idcontatto"
                    sql = sql & vbCrLf & " having not Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
                    sql = sql & vbCrLf & " ) "
                    EseguiSqlComm(sql)
                    ' From here an error jumps to L2, which shows the message and resumes at the
                    ' next statement, so a failing update does not stop the ones after it.
                    On Error GoTo L2
                    ' Runs after the clearing update, so a zero euro balance for the row's contact
                    ' and sede pair in Saldisedecontatti flags the row even if it was just
                    ' cleared.
                    sql = "update " & NomeTabella & " set spunta = 1 where "
                    sql = sql & vbCrLf & " exists (select Euro from Saldisedecontatti"
                    sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
                    sql = sql & vbCrLf & " AND idsedecompetenza = " & NomeTabella & ".idsedecompetenza"
                    sql = sql & vbCrLf & " and euro = 0) "
                    EseguiSqlComm(sql)

                    ' Does the same for the contact and project pair through
                    ' Saldiprogetticontatti; a row matching either table ends with spunta = 1.
                    sql = "update " & NomeTabella & " set spunta = 1 where "
                    sql = sql & vbCrLf & " exists (select Euro from Saldiprogetticontatti"
                    sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
                    sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
                    sql = sql & vbCrLf & " and euro = 0) "
                    EseguiSqlComm(sql)
                    CalcolaTotali()
                    Ridimensiona()

                End If
                ' Ctrl+X, once confirmed, clears spunta on all rows with no filter.
                If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
                    If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    DataGrid1.Rows.Item(C_rig).Selected = True
                    DataGrid1.Rows.Item(C_rig).Selected = True
                    sql = "update " & NomeTabella & " set spunta = 0 "
                    EseguiSqlComm(sql)
                    CalcolaTotali()
                    Ridimensiona()
                End If
                ' Ctrl+Z clears every flag, then sets it on rows matching the active filters; if
                ' no filter is set, the update has no where clause and flags every row.
                If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
                    If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                    sql = "update " & NomeTabella & " set spunta = 0 "
                    EseguiSqlComm(sql)
                    sql = "update " & NomeTabella & " set spunta = 1 "
                    If Not IsNt(C_ProgettoComp) Then
                        sql = sql & vbCrLf & " where "
                        sql = sql & NomeTabella & ".idprogettorendiconto = "
                        sql = sql & C_ProgettoComp
                    End If
                    If Not IsNt(C_Contatto) Then
                        ' Looking for "where" in the text built so far chooses the joiner. With
                        ' only a contact of 5 the result is "where ( T.idcontatto =5 )"; with
                        ' project 3 as well it becomes "where T.idprogettorendiconto = 3 and (
                        ' T.idcontatto =5 )".
                        If InStr(1, sql, "where") Then
                            sql = sql & vbCrLf & " and "
                        Else
                            sql = sql & vbCrLf & " where "
                        End If
                        sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
                        sql = sql & vbCrLf & " ) "
                    End If
                    If Not IsNt(C_FiltraComp) Then
                        If InStr(1, sql, "where") Then
                            sql = sql & vbCrLf & " and "
                        Else
                            sql = sql & vbCrLf & " where "
                        End If
                        sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
                        sql = sql & vbCrLf & " ) "
                    End If
                    EseguiSqlComm(sql)
                    CalcolaTotali()
                    Ridimensiona()
                End If
                ' Keeps normal flow from falling into the L2 handler.
                Exit Sub
' L2 is reached only after Ctrl+P arms On Error GoTo L2; Resume Next continues with the statement
' after the one that failed.
L2:
                MsgBox(Err.Description)
                Resume Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Data must be filled first. An empty DataReg takes the Data value, and the whole text is
    ''' selected so that typing replaces it.
    ''' </summary>
    Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter
        If IsNt(Me.Data.Text) Then
            Me.Data.Focus()
            Exit Sub
        End If
        If IsNt((Me.DataReg.Text)) Then
            Me.DataReg.Text = Me.Data.Text
        End If
        With DataReg
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter the date is rewritten by Formatta_data, and valida, as left by that call,
        ' decides the path. A bad date is selected again and the jump to L0 skips the reload.
        If KeyAscii = 13 Then
            If IsNt(DataReg.Text) Then
                Exit Sub
            End If
            Val_Data = DataReg.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                DataReg.SelectionStart = 0
                DataReg.SelectionLength = Len(DataReg.Text)
                DataReg.Focus()
                GoTo L0
            Else
                Me.DataReg.Text = Val_Data
                ' The same date is passed as both bounds, with 10000001 and Id_SedeGlobale. A
                ' False result shows S_WrongDate and skips the reload.
                If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate)
                    Me.DataReg.Focus()
                    GoTo L0
                End If
            End If
            ' Only a date that passes both checks reloads the rows with CaricaChiusureNew,
            ' recomputes the totals and moves focus to Command3.
            CaricaChiusureNew()
            CalcolaTotali()
            Ridimensiona()
            Command3.Focus()
        End If
L0:
        ' KeyAscii is never changed in this handler, so Handled stays False and the key goes on to
        ' the control.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        ' Enter or Tab requires a contact, else focus goes to DataCombo2, and then requires Data.
        ' Because of the contact check, every path that builds the update adds the idcontatto
        ' clause.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Contatto) Then
                DataCombo2.Focus()
                Exit Sub
            End If
            If IsNt(Me.Data.Text) Then
                Me.Data.Focus()
                Exit Sub
            End If
            If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            sql = "update " & NomeTabella & " set spunta = 0 "
            EseguiSqlComm(sql)
            sql = "update " & NomeTabella & " set spunta = 1 "
            If Not IsNt(C_ProgettoComp) Then
                sql = sql & vbCrLf & " where "
                sql = sql & NomeTabella & ".idprogettorendiconto = "
                sql = sql & C_ProgettoComp
            End If
            If Not IsNt(C_Contatto) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
                sql = sql & vbCrLf & " ) "
            End If
            If Not IsNt(C_FiltraComp) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
                sql = sql & vbCrLf & " ) "
            End If
            EseguiSqlComm(sql)
            CalcolaTotali()
            Ridimensiona()
        End If
    End Sub

    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        ' eventArgs.Shift is a Boolean, so comparing it with 0 means Delete without Shift.
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            ' The project filter is cleared before the question, so it stays cleared even when the
            ' user answers No; on Yes, rows are flagged again by the remaining filters.
            C_ProgettoComp = 0
            If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            sql = "update " & NomeTabella & " set spunta = 0 "
            EseguiSqlComm(sql)
            sql = "update " & NomeTabella & " set spunta = 1 "
            If Not IsNt(C_ProgettoComp) Then
                sql = sql & vbCrLf & " where "
                sql = sql & NomeTabella & ".idprogettorendiconto = "
                sql = sql & C_ProgettoComp
            End If
            If Not IsNt(C_Contatto) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
                sql = sql & vbCrLf & " ) "
            End If
            If Not IsNt(C_FiltraComp) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
                sql = sql & vbCrLf & " ) "
            End If
            EseguiSqlComm(sql)
            CalcolaTotali()
            Ridimensiona()
        End If
    End Sub

    Private Sub DcSedi_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcSedi.SelectionChangeCommitted
        ' A Nothing selection is ignored, and both Data and DataReg must be filled before the sede
        ' filter is applied.
        If DcSedi.SelectedValue Is Nothing Then
            Exit Sub
        End If
        If IsNt(Me.Data.Text) Then
            Me.Data.Focus()
            Exit Sub
        End If
        If IsNt(Me.DataReg.Text) Then
            Me.DataReg.Focus()
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.Default
        ' The chosen sede becomes C_FiltraComp before the confirmation, so the filter is kept even
        ' if the user declines to flag the rows.
        C_FiltraComp = DcSedi.SelectedValue
        DcSedi.Text = DcSedi.GetItemText(DcSedi.SelectedItem)
        If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        sql = "update " & NomeTabella & " set spunta = 0 "
        EseguiSqlComm(sql)
        sql = "update " & NomeTabella & " set spunta = 1 "
        If Not IsNt(C_ProgettoComp) Then
            sql = sql & vbCrLf & " where "
            sql = sql & NomeTabella & ".idprogettorendiconto = "
            sql = sql & C_ProgettoComp
        End If
        If Not IsNt(C_Contatto) Then
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        End If
        If Not IsNt(C_FiltraComp) Then
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
            sql = sql & vbCrLf & " ) "
        End If
        EseguiSqlComm(sql)
        CalcolaTotali()
        Ridimensiona()
    End Sub

    Private Sub DcSedi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedi.Enter
        ' Each time focus enters the combo, the sede filter is reset to 0 and the text is filled
        ' by CaricaValore for that id. The filter stays 0 until a selection is committed or Enter
        ' or Tab applies it.
        C_FiltraComp = 0
        Me.DcSedi.Text = CaricaValore("elencosedi", "città", "idsede", C_FiltraComp)
        DcSedi.Select(0, Len(DcSedi.Text))
    End Sub

    Private Sub DcSedi_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedi.KeyPress
        ' On Enter or Tab with Data filled, an empty DataReg ends the handler with no change.
        ' Otherwise DataReg is checked as in its own KeyPress handler, but CaricaChiusureNew is
        ' not called, so the rows are not reloaded before flagging.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_FiltraComp) Then
            End If
            If IsNt(Me.Data.Text) Then
                Me.Data.Focus()
                Exit Sub
            End If
            If Not IsNt(Me.DataReg.Text) Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataReg.SelectionStart = 0
                    DataReg.SelectionLength = Len(DataReg.Text)
                    DataReg.Focus()
                    Exit Sub
                Else
                    Me.DataReg.Text = Val_Data
                    If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate)
                        Me.DataReg.Focus()
                        Exit Sub
                    End If
                End If
                ' Focus moves to Command3 before the confirmation, so it has moved on even if the
                ' user answers No.
                Command3.Focus()
                If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
                sql = "update " & NomeTabella & " set spunta = 0 "
                EseguiSqlComm(sql)
                sql = "update " & NomeTabella & " set spunta = 1 "
                If Not IsNt(C_ProgettoComp) Then
                    sql = sql & vbCrLf & " where "
                    sql = sql & NomeTabella & ".idprogettorendiconto = "
                    sql = sql & C_ProgettoComp
                End If
                If Not IsNt(C_Contatto) Then
                    If InStr(1, sql, "where") Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
                    sql = sql & vbCrLf & " ) "
                End If
                If Not IsNt(C_FiltraComp) Then
                    If InStr(1, sql, "where") Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & " where "
                    End If
                    sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
                    sql = sql & vbCrLf & " ) "
                End If
                EseguiSqlComm(sql)
                CalcolaTotali()
                Ridimensiona()
            End If
        End If
    End Sub

    Private Sub DcSedi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedi.KeyUp
        ' Delete without Shift clears the sede filter before asking. On Yes, rows are flagged
        ' again by project and contact only.
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            C_FiltraComp = 0
            If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            sql = "update " & NomeTabella & " set spunta = 0 "
            EseguiSqlComm(sql)
            sql = "update " & NomeTabella & " set spunta = 1 "
            If Not IsNt(C_ProgettoComp) Then
                sql = sql & vbCrLf & " where "
                sql = sql & NomeTabella & ".idprogettorendiconto = "
                sql = sql & C_ProgettoComp
            End If
            If Not IsNt(C_Contatto) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " ( " & NomeTabella & ".idcontatto =" & C_Contatto
                sql = sql & vbCrLf & " ) "
            End If
            If Not IsNt(C_FiltraComp) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " ( " & NomeTabella & ".idsedecompetenza =" & C_FiltraComp
                sql = sql & vbCrLf & " ) "
            End If
            EseguiSqlComm(sql)
            CalcolaTotali()
            Ridimensiona()
        End If
    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab becomes character 0, so the key is marked handled and swallowed, and focus
        ' moves to Command3; On Error Resume Next ignores a failed Focus call.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            KeyAscii = 0
            On Error Resume Next
            Command3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
