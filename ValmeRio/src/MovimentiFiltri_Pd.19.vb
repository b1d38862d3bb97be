' Partial form class that drives a filter for ledger movements: a combo of reclassified account
' groups, a routine that copies control captions into a dictionary table, and two check boxes that
' exclude each other. Choosing the group in the combo, or entering the combo, reads the group's
' row by its id into the shared fields C_GruppoCee, C_idCodice and C_Mastro. Both lookups build
' their query in the shared sql field and run it on cn through the recordset object held in
' rrcd30. Each lookup closes that recordset after reading it. CaricaListaControlli adds a
' dictionary row for a form and control name only when no such row exists yet.
Partial Friend Class MovimentiFiltri_Pd
	Inherits System.Windows.Forms.Form

    Private Sub DataCombocee_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataComboCee.SelectionChangeCommitted
        ' A commit with no underlying value leaves the group, code, ledger and focus untouched.
        If DataComboCee.SelectedValue Is Nothing Then Exit Sub
        Dim gruppoPrecedente As Object = C_GruppoCee
        C_GruppoCee = DataComboCee.SelectedValue
        ' Shows the item's display text at once; when the lookup below finds the row, it is
        ' replaced by the code and name text.
        DataComboCee.Text = DataComboCee.GetItemText(DataComboCee.SelectedItem)
        ' The group row is read only when IsNt is false for the new id; otherwise just the display
        ' text and focus change.
        If Not IsNt(C_GruppoCee) Then
            sql = " select  "
            ' The conto column joins code and name with a space. For example, code "B.II" and name
            ' "Crediti" give "B.II Crediti", which becomes the combo text.
            sql = sql & vbCrLf & "idcodice +' ' +  conto as conto, idcodice, IDMacroContiCoge "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " GruppiCogeRiclCee "
            sql = sql & vbCrLf & " where "
            ' The id is concatenated as a bare number, so an id of 42 yields "( idautonumber =42
            ' )" and matches at most the row with that key.
            sql = sql & vbCrLf & " ( idautonumber =" & C_GruppoCee & " ) "
            Dim rsGruppo As ADODB.Recordset = rrcd30

            ' From here to the end of the handler, a runtime error does not stop execution; the
            ' next statement runs. So the existing check below, EOF, Close and the focus change
            ' are still reached after a failed Open.
            On Error Resume Next

            ' Opens a keyset cursor with pessimistic locking on the shared connection cn.
            rsGruppo.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If the lookup cannot run, the previous group stays selected so id, code and ledger match.
            If Err.Number <> 0 Then C_GruppoCee = gruppoPrecedente

            ' If no row has this id, C_GruppoCee keeps the new id while C_idCodice and C_Mastro
            ' keep their previous values.
            If Not rsGruppo.EOF Then
                C_idCodice = rsGruppo.Fields.Item("idcodice").Value
                C_Mastro = rsGruppo.Fields.Item("IDMacroContiCoge").Value
                DataComboCee.Text = rsGruppo.Fields.Item("conto").Value
            End If

            ' Closing leaves the shared recordset object free to be opened again by the next
            ' lookup in either handler.
            rsGruppo.Close()
            ' Only the local reference is cleared; rrcd30 still refers to the same recordset
            ' object.
            rsGruppo = Nothing

        End If

        ' Reached after every committed non-empty choice, whether or not the lookup ran. A choice
        ' moves focus to Command4, while Enter or Tab typed in the combo moves it to Command2.
        Command4.Focus()
    End Sub
    Private Sub DataComboCee_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboCee.Enter
        ' Each time focus arrives, the combo text is rewritten from the stored group id, so it
        ' shows the code and name of C_GruppoCee rather than anything typed earlier.
        If Not IsNt(C_GruppoCee) Then
            sql = " select  "
            sql = sql & vbCrLf & "idcodice +' ' +  conto as conto, idcodice, IDMacroContiCoge "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " GruppiCogeRiclCee "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( idautonumber =" & C_GruppoCee & " ) "
            Dim rsGruppo As ADODB.Recordset = rrcd30

            ' No previous group is saved here because this handler never changes C_GruppoCee; a
            ' failed lookup leaves the group fields as they were.
            On Error Resume Next

            rsGruppo.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' A missing row leaves C_idCodice, C_Mastro and the current combo text unchanged.
            If Not rsGruppo.EOF Then
                C_idCodice = rsGruppo.Fields.Item("idcodice").Value
                C_Mastro = rsGruppo.Fields.Item("IDMacroContiCoge").Value
                DataComboCee.Text = rsGruppo.Fields.Item("conto").Value
            End If

            rsGruppo.Close()
            rsGruppo = Nothing


        End If


        With DataComboCee
            ' Selects the whole text so the next keystroke replaces it. For "B.II Crediti", Len
            ' gives 12 and the selection covers characters 0 to 11.
            .Select(0, Len(.Text))
        End With

        Exit Sub
        Resume Next
    End Sub
    Private Sub DataComboCee_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataComboCee.KeyPress
        ' Character codes 13 and 9 are carriage return and tab. Marking them handled stops the
        ' combo from processing the key itself before focus moves on.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Command2.Focus()
        End If
    End Sub
#Region "Dictionary"
    ''' <summary>
    ''' Stores each caption under the form's name and the control's name, in the EN column, for the
    ''' form itself and for the controls inside TabPage1 to TabPage6.
    ''' </summary>
    Private Sub CaricaListaControlli()

        Dim Ctl As Control

        Dim Nome_Form, NomeControllo, testo As String
        Nome_Form = Me.Name
        NomeControllo = ""
        testo = ""
        ' Only the form's direct children are visited here; controls placed inside the tab pages
        ' are reached by the loops that follow.
        For Each Ctl In Me.Controls

            If Ctl.GetType Is GetType(Label) Then
                NomeControllo = Ctl.Name
                testo = Ctl.Text
            End If
            If Ctl.GetType Is GetType(TabPage) Then
            End If

            If Ctl.GetType Is GetType(TabPage) Then
            End If
            If Ctl.GetType Is GetType(Button) Then
                NomeControllo = Ctl.Name
                testo = Ctl.Text
            End If

            If NomeControllo = "lblCopyright" Then GoTo ProssimoCiclo
            If NomeControllo = "lblVersion" Then GoTo ProssimoCiclo
            If Not IsNt(testo) Then
                ' Existence check and insert run as one batch, so a form and control pair is
                ' stored at most once. Running the routine again leaves existing rows, and the
                ' text already in EN, unchanged.
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                ' Each value has its single quotes doubled for the SQL literal. A caption such as
                ' Dell'anno is sent as 'Dell''anno' and stored as Dell'anno.
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
ProssimoCiclo:
        Next

        Dim ct As Control

        ' For every control on the page, the page's own caption is first offered under the name
        ' "TabPage1", then the control's caption. After the first control the page row already
        ' exists and the check skips it. A page with no controls adds no row, not even for its
        ' caption.
        For Each ct In TabPage1.Controls
            NomeControllo = "TabPage1"
            testo = TabPage1.Text
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If

            If ct.GetType Is GetType(Button) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If ct.GetType Is GetType(Label) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
        Next

        ' Same two steps as TabPage1: first the page caption under "TabPage2", then the caption of
        ' a Button or Label on the page.
        For Each ct In TabPage2.Controls
            NomeControllo = "TabPage2"
            testo = TabPage2.Text
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
            If ct.GetType Is GetType(Button) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If ct.GetType Is GetType(Label) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
        Next

        ' Here a Label's name and text are taken before the first insert, so a Label is stored by
        ' the first batch and found already present by the second. For a Button, the first batch
        ' stores the page caption and the second stores the button.
        For Each ct In TabPage3.Controls
            NomeControllo = "TabPage3"
            testo = TabPage3.Text

            If ct.GetType Is GetType(Label) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
            If ct.GetType Is GetType(Button) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
        Next

        ' Same order as TabPage3: Label before the first insert, Button before the second, with
        ' the page caption under "TabPage4".
        For Each ct In TabPage4.Controls
            NomeControllo = "TabPage4"
            testo = TabPage4.Text

            If ct.GetType Is GetType(Label) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
            If ct.GetType Is GetType(Button) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
        Next

        ' Same order as TabPage3, with the page caption stored under "TabPage5".
        For Each ct In TabPage5.Controls
            NomeControllo = "TabPage5"
            testo = TabPage5.Text

            If ct.GetType Is GetType(Label) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If

            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
            If ct.GetType Is GetType(Button) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
        Next
        ' Same order as TabPage3, with the page caption stored under "TabPage6"; this is the last
        ' page whose controls are stored.
        For Each ct In TabPage6.Controls
            NomeControllo = "TabPage6"
            testo = TabPage6.Text

            If ct.GetType Is GetType(Label) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If

            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
            If ct.GetType Is GetType(Button) Then
                NomeControllo = ct.Name
                testo = ct.Text
            End If
            If Not IsNt(testo) Then
                sql = " IF not exists (select Label From PSlip_Dictionarys  "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " FormName ='" & Replace(Nome_Form, "'", "''") & "'"
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " Label ='" & Replace(NomeControllo, "'", "''") & "'"
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & "INSERT INTO PSlip_Dictionarys    (FormName,Label,EN) VALUES"
                sql = sql & vbCrLf & "('" & Replace(Nome_Form, "'", "''") & "','" & Replace(NomeControllo, "'", "''") & "','" & Replace(testo, "'", "''") & "')"
                cn.Execute(sql)
            End If
        Next

    End Sub
#End Region
    Private Sub CheckP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckP.CheckedChanged
        ' Only checking acts. Unchecking CheckP changes nothing here, so both boxes may end up
        ' unchecked.
        If CheckP.Checked Then
            AzzeraFiltriParz()
            ' Unchecking CheckE raises its CheckedChanged handler, which does nothing while CheckE
            ' is unchecked, so the two handlers do not call each other in a loop.
            CheckE.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

    End Sub

    Private Sub CheckE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckE.CheckedChanged
        ' Mirror of CheckP: checking CheckE calls AzzeraFiltriParz and clears CheckP, so at most
        ' one of the two stays checked.
        If CheckE.Checked Then
            AzzeraFiltriParz()
            ' This raises CheckP's handler, which returns at once because CheckP is now unchecked.
            CheckP.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

End Class
