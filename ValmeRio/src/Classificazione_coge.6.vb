' Lets the user classify an account by choosing, in order, a section in DCQuadroBil, a group in
' DataCombo1, a subgroup in DataCombo2, a detail text and a reclassification in DcCee, then saving
' with Command4. The handlers pass values to each other through shared form fields: C_Macro,
' IdGruppo, IDsottogruppo, C_Cee, C_idCodice, C_Mas, C_Con and N_riga. Each step reloads the next
' list from the database and moves the focus forward. When N_riga holds a grid row's IdAutonumber,
' the lists show that row's stored values. When Id_SedeGlobale is above 1, every query is narrowed
' to idmacro 3 and the IDGruppi or IDCodice pattern.
Imports ADODB
Partial Friend Class Classificazione_coge
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Required values are checked in a fixed order. The first empty one shows S_NonCompleto, moves
    ''' the focus to its control where there is one, sets Errore and stops. Salvataggio runs only
    ''' when every check passes.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' A failing statement, such as a Focus call on a control that cannot take focus, is
        ' skipped and the handler goes on.
        On Error Resume Next
        If IsNt(IdGruppo) Then
            MsgBox(S_NonCompleto)

            Errore = True
            Exit Sub
        End If
        If IsNt(C_Macro) Then
            MsgBox(S_NonCompleto)
            DCQuadroBil.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(IDsottogruppo) Then
            MsgBox(S_NonCompleto)
            DataCombo2.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(Dettagli.Text) Then
            MsgBox(S_NonCompleto)
            Dettagli.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(C_idCodice) Then
            MsgBox(S_NonCompleto)
            DcCee.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(IDsottogruppo) Then
            MsgBox(S_NonCompleto)
            Errore = True
            Exit Sub
        End If
        If IsNt(Budgetitem.Text) Then
            MsgBox(S_NonCompleto)
            Budgetitem.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(Category.Text) Then
            MsgBox(S_NonCompleto)
            Category.Focus()
            Errore = True
            Exit Sub
        End If


        Call Salvataggio()
        ' Errore is read again after Salvataggio, so the grid reload and the reset run only after
        ' a save that succeeded. The focus then returns to the first list for the next entry.
        If Errore = True Then Exit Sub
        Call Ridimensiona()
        Call Azzera()
        DCQuadroBil.Focus()

    End Sub
    Private Sub DataCombo1_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        ' While a grid row is being edited, the box is filled with that row's stored group. The
        ' whole text is then selected, so typing replaces it.
        If Not IsNt(N_riga) Then
            DataCombo1.Text = CaricaValore("Gruppicoge", "gruppi", "idautonumber", N_riga)
        End If

        With DataCombo1
            .Select(0, Len(DataCombo1.Text))
        End With

    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Only Enter (13) or Tab (9) commit the typed group. Any other key passes through with no
        ' effect here.
        If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then Exit Sub


        On Error Resume Next

        IdGruppo = DataCombo1.Text
        ' C_Mas keeps the group so that DCQuadroBil_SelectionChangeCommitted can put it back after
        ' it reloads DataCombo1.
        C_Mas = DataCombo1.Text

        If Not IsNt(C_Cee) Then
            DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
        End If
        If Not IsNt(C_Cee) Then
            DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
        End If


        ' When both the section and the group are blank, the focus jumps to Command13 and the
        ' subgroup list is neither reloaded nor enabled.
        If IsNt(DCQuadroBil.Text) Then
            If IsNt(DataCombo1.Text) Then
                Command13.Focus()
                Exit Sub
            End If
        End If
        If Not IsNt(IdGruppo) Then
            ' Apostrofo runs before the value is quoted into the SQL below, and C_Mas takes the
            ' processed value.
            IdGruppo = Apostrofo(IdGruppo)
            C_Mas = IdGruppo
            Me.Cursor = Cursors.AppStarting


            sql = "SELECT Sottogruppi From gruppicoge " & vbCrLf
            sql = sql & " where Gruppi = '" & IdGruppo & "'  " & vbCrLf
            If Id_SedeGlobale > 1 Then
                sql = sql & " AND (IDGruppi like 'C.IV.%.2')" & vbCrLf
            End If
            sql = sql & " GROUP BY Sottogruppi  ORDER BY Sottogruppi"
            CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")

            '****************************************************CARICO DATI

            If Not IsNt(N_riga) Then
                ' The edited row's subgroup wins over C_Con. C_Con is used only when no grid row
                ' is being edited.
                DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
            ElseIf Not IsNt(C_Con) Then
                DataCombo2.Text = C_Con
            End If
            Me.Cursor = Cursors.Default
        End If
        DataCombo2.Enabled = True
        DataCombo2.Focus()
    End Sub

    Private Sub DataCombo2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.Enter
        ' Without a group, the focus returns to DataCombo1, so the subgroup list cannot be filled
        ' in first.
        If IsNt(IdGruppo) Then
            DataCombo1.Focus()
            Exit Sub
        End If

        If Not IsNt(N_riga) Then
            DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
        End If

        ' The list is rebuilt on every entry from the current IdGruppo, with the same pattern
        ' filter used by the other group queries.
        sql = "SELECT Sottogruppi From gruppicoge " & vbCrLf
        sql = sql & " where Gruppi = '" & IdGruppo & "'  " & vbCrLf
        If Id_SedeGlobale > 1 Then
            sql = sql & " AND (IDGruppi like 'C.IV.%.2')" & vbCrLf
        End If
        sql = sql & " GROUP BY Sottogruppi  ORDER BY Sottogruppi"
        CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")
        '****************************************************CARICO DATI

        If Not IsNt(N_riga) Then
            ' The edited row's value is set again after CaricaCB has rebuilt the list.
            DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
        ElseIf Not IsNt(C_Con) Then
            DataCombo2.Text = C_Con
        End If
        On Error Resume Next
        With DataCombo2
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Enter or Tab always enables Dettagli and moves the focus there. Only a non-empty
        ' subgroup is passed through Apostrofo before it is stored in C_Con.
        If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then Exit Sub
        On Error Resume Next
        IDsottogruppo = DataCombo2.Text

        If Not IsNt(IDsottogruppo) Then
            IDsottogruppo = Apostrofo(IDsottogruppo)
            C_Con = IDsottogruppo
            If Not IsNt(C_Cee) Then
                DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
            End If
            Dettagli.Enabled = True
            Dettagli.Focus()
        Else
            C_Con = DataCombo2.Text
            If Not IsNt(C_Cee) Then
                DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
            End If
            Dettagli.Enabled = True
            Dettagli.Focus()
        End If

    End Sub
    Private Sub DCQuadroBil_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCQuadroBil.SelectionChangeCommitted
        If DCQuadroBil.SelectedValue Is Nothing Then Exit Sub

        ' C_Macro takes the selected value member, which is idmacro in the list loaded at form
        ' load.
        C_Macro = DCQuadroBil.SelectedValue
        DCQuadroBil.Text = DCQuadroBil.GetItemText(DCQuadroBil.SelectedItem)

        ' When Id_SedeGlobale is 1, all three lists are filtered by the chosen C_Macro. In the
        ' other branch they are fixed to idmacro 3 whatever was chosen, and only the displayed
        ' Natura follows C_Macro.
        If Id_SedeGlobale = 1 Then

            '********************
            If Not IsNt(C_Macro) Then
                sql = " select IdAutonumber as ID, "

                sql = sql & vbCrLf & "  idcodice +' ' +  conto as conto "
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " GruppiCogeRiclCee "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " IDMacroContiCoge = " & C_Macro
                sql = sql & vbCrLf & " ORDER BY "
                sql = sql & vbCrLf & "  idcodice +' ' +  conto"
                CaricaCB(DcCee, sql, "conto", "Id")


                DCQuadroBil.Text = CaricaValore("macroconticoge", "Natura", "idmacro", C_Macro)

                sql = "SELECT Gruppi From gruppicoge " & vbCrLf
                sql = sql & " WHERE idmacro =" & C_Macro & vbCrLf
                sql = sql & " GROUP BY gruppi, idmacro " & vbCrLf

                sql = sql & " ORDER BY Gruppi"
                CaricaCB(DataCombo1, sql, "gruppi", "gruppi")
                ' From here, a failing subgroup load or restore is skipped so that DataCombo1
                ' still gets enabled and focused.
                On Error Resume Next
                sql = "SELECT Sottogruppi From gruppicoge " & vbCrLf
                sql = sql & " WHERE idmacro =" & C_Macro & vbCrLf
                sql = sql & " GROUP BY Sottogruppi  ORDER BY Sottogruppi"
                CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")
                '****************************************************CARICO DATI
                If Not IsNt(N_riga) Then
                    DataCombo1.Text = CaricaValore("Gruppicoge", "gruppi", "idautonumber", N_riga)
                    DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
                End If


                ' These values are applied after the edited row's values, so they override them.
                ' For example, a group typed earlier in C_Mas replaces the row's group.
                If Not IsNt(C_Mas) Then
                    DataCombo1.Text = C_Mas
                End If
                If Not IsNt(C_Con) Then
                    DataCombo2.Text = C_Con
                End If
                DataCombo1.Enabled = True
                DataCombo1.Focus()
            End If
        Else
            'ALTRA SEDE
            If Not IsNt(C_Macro) Then
                sql = " select IdAutonumber as ID, "

                sql = sql & vbCrLf & "  idcodice +' ' +  conto as conto "
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " GruppiCogeRiclCee "
                sql = sql & vbCrLf & " where  (IDCodice like 'C.IV.%.2')  "
                sql = sql & vbCrLf & " AND IDMacroContiCoge = 3"
                sql = sql & vbCrLf & " ORDER BY "
                sql = sql & vbCrLf & "  idcodice +' ' +  conto"
                CaricaCB(DcCee, sql, "conto", "Id")


                DCQuadroBil.Text = CaricaValore("macroconticoge", "Natura", "idmacro", C_Macro)

                sql = "SELECT Gruppi From gruppicoge " & vbCrLf
                sql = sql & " WHERE idmacro =3 AND (IDGruppi like 'C.IV.%.2')" & vbCrLf
                sql = sql & " GROUP BY gruppi, idmacro " & vbCrLf

                sql = sql & " ORDER BY Gruppi"
                CaricaCB(DataCombo1, sql, "gruppi", "gruppi")

                On Error Resume Next
                sql = "SELECT Sottogruppi From gruppicoge " & vbCrLf
                sql = sql & " WHERE idmacro =3" & vbCrLf
                sql = sql & " AND (IDGruppi like 'C.IV.%.2')" & vbCrLf
                sql = sql & " GROUP BY Sottogruppi  ORDER BY Sottogruppi"
                CaricaCB(DataCombo2, sql, "sottogruppi", "sottogruppi")
                '****************************************************CARICO DATI
                If Not IsNt(N_riga) Then
                    DataCombo1.Text = CaricaValore("Gruppicoge", "gruppi", "idautonumber", N_riga)
                    DataCombo2.Text = CaricaValore("Gruppicoge", "sottogruppi", "idautonumber", N_riga)
                End If


                If Not IsNt(C_Mas) Then
                    DataCombo1.Text = C_Mas
                End If
                If Not IsNt(C_Con) Then
                    DataCombo2.Text = C_Con
                End If
                DataCombo1.Enabled = True
                DataCombo1.Focus()
            End If

        End If


    End Sub

    Private Sub DcCee_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcCee.SelectionChangeCommitted
        If DcCee.SelectedValue Is Nothing Then Exit Sub

        ' C_Cee holds the IdAutonumber of the chosen reclassification, because the list uses the
        ' ID alias as its value member. C_idCodice is then read from that row.
        C_Cee = DcCee.SelectedValue

        C_idCodice = CaricaValore("gruppicogericlcee", "idcodice", "idautonumber", C_Cee)
        DcCee.Text = DcCee.GetItemText(DcCee.SelectedItem)
        Command4.Focus()

        If Not IsNt(C_Cee) Then
            ' The text is then replaced by Conto alone, without the code prefix the list items
            ' show.
            DcCee.Text = CaricaValore("GruppiCogeRiclCee", "Conto", "idautonumber", C_Cee)
        End If

        If DcCee.SelectedValue Is Nothing Then Exit Sub
    End Sub

    Private Sub DcCee_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcCee.Enter
        ' No reclassification can be entered before a section is chosen. The focus is sent back to
        ' DCQuadroBil.
        If IsNt(C_Macro) Then
            DCQuadroBil.Focus()
            Exit Sub
        End If

        If Not IsNt(C_Cee) Then
            DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)
        End If
        If Not IsNt(C_Macro) Then
            DCQuadroBil.Text = CaricaValore("macroconticoge", "Natura", "IDMacro", C_Macro)
        End If
        ' The stored reclassification is read only when it belongs to the current C_Macro. A row
        ' from another section leaves C_idCodice and the text as they were.
        If Not IsNt(C_Cee) Then
            sql = " select  "

            sql = sql & vbCrLf & "  idcodice +' ' +  conto as conto, idcodice "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " GruppiCogeRiclCee "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " IDMacroContiCoge = " & C_Macro
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ( idautonumber =" & C_Cee & " ) "
            With rrcd30
                ' Any error from here resumes at the next statement, including a failed Open, so
                ' the select-all below still runs.
                On Error GoTo vbErrorHandler
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    C_idCodice = .Fields("idcodice").Value
                    DcCee.Text = .Fields("conto").Value
                End If
                .Close()
            End With

        End If

        '*****************************
        With DcCee
            .Select(0, Len(.Text))
        End With
        ' Normal flow leaves here, so it never falls into the handler below.
        Exit Sub
vbErrorHandler:
        Resume Next

    End Sub

    Private Sub DcCee_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCee.KeyPress
        If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then Exit Sub
        ' Enter or Tab with no reclassification chosen does nothing. Otherwise C_idCodice is
        ' refreshed and the focus moves to Command4.
        If IsNt(C_Cee) Then Exit Sub
        On Error Resume Next
        C_idCodice = CaricaValore("gruppicogericlcee", "idcodice", "idautonumber", C_Cee)

        Command4.Focus()

    End Sub

    Private Sub CaricaDcCee()
        ' A first query reads idcodice for C_Cee, storing 0 when it is empty. A second query
        ' refreshes the id and the display text only when the row belongs to C_Macro.
        If IsNt(C_Cee) Then Exit Sub

        sql = " select * "
        sql = sql & vbCrLf & " from gruppicogericlcee"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idautonumber = " & C_Cee
        ' Errors are resumed at the next line, first through the handler and then inline, so one
        ' failed query does not stop the rest.
        On Error GoTo vbErrorHandler
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Stringa = ""
        On Error Resume Next
        If Not rrcd0.EOF Then
            C_idCodice = rrcd0.Fields("idCodice").Value
            If IsNt(C_idCodice) Then C_idCodice = 0
        End If
        rrcd0.Close()

        sql = " select IdAutonumber as ID, "
        sql = sql & vbCrLf & "  idcodice +' ' +  conto as conto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IDMacroContiCoge = " & C_Macro
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ( idautonumber =" & C_Cee & ") "
        With rrcd30
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                C_Cee = .Fields("id").Value

                C_idCodice = rrcd0.Fields("idCodice").Value
                DcCee.Text = .Fields("conto").Value
            End If
            .Close()
        End With
        Exit Sub
vbErrorHandler:
        Resume Next
    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        ' The scroll position and the current row are saved in PosStart1 and PosDgv1 before
        ' Visualizza runs, for use after the reload.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Call Visualizza()
        ' The row's idmacro becomes C_Macro. The focus then goes to DCQuadroBil to start the
        ' selection chain for this row.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idmacro").Value) Then
            C_Macro = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idMacro").Value
        End If

        DCQuadroBil.Focus()
    End Sub

    Private Sub Dettagli_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Dettagli.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab passes the text through Apostrofo and moves on to Category. The key itself
        ' is not consumed.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            With Dettagli
                .Text = Apostrofo(.Text)
            End With
            Category.Enabled = True
            Category.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' Handled is set only for a zero character, so every other key reaches the text box.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Classificazione_coge_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ForeColorChanged


    End Sub


    Private Sub Classificazione_coge_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        On Error Resume Next
        ' The label is stretched across the top at full width. The grid follows the form with
        ' fixed margins: a form 800 by 600 with the grid top at 100 gives a grid 771 wide and 455
        ' high.
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid1.Width = Me.Width - 29
        DataGrid1.Height = Me.Height - DataGrid1.Top - 45

    End Sub

    Private Sub Classificazione_coge_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Back_Form runs whenever the form closes, however it was closed.
        Call Back_Form()

    End Sub

    Private Sub Number_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Number.Enter
        ' Entering the account field selects all of its text, so a new value replaces the old one.
        With Number
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
