' Event handlers for a form that filters transaction rows in a grid by either a project
' (DataCombo1) or a site (DataCombo2), then edits or ticks those rows. The two filters exclude
' each other. Committing one zeroes the other and C_Valuta, and clears both radio buttons, before
' CaricaSede or CaricaSedeAmm loads the dependent data. Enter in DataFine validates the end date
' and keeps the following day in Val_Data. A double-click on a row stores its transaction number
' and site, runs Close_rrcd and then Correggi_Contabilità, and hides the form when Errore is still
' False.
Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form

    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted

        If (DataCombo1.SelectedValue Is Nothing) Then Exit Sub

        ' Picking a project clears the site so only one filter is active.
        C_Sede = 0#
        C_Progetto = DataCombo1.SelectedValue
        ' Writes the item's display text back so the visible text matches the committed value.
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        C_Valuta = 0#
        Call CaricaSede()
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress

        ' Key code 13 is Enter. When a project is already set, this only resets the radio buttons
        ' and currency and does not reload anything.
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(C_Progetto) = False Then
                RadioButton1.Checked = False
                RadioButton2.Checked = False
                C_Valuta = 0#
            End If
        End If

    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        If Asc(e.KeyChar) = 13 Then
            ' C_Sede must be non-empty, numeric and positive, so the 0 left by a project selection
            ' prevents CaricaSedeAmm from running.
            If IsNothing.IsNt(C_Sede) = False And IsNumeric(C_Sede) And C_Sede > 0 Then
                RadioButton1.Checked = False
                RadioButton2.Checked = False
                Call CaricaSedeAmm()
            End If
        End If

    End Sub

    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If (DataCombo2.SelectedValue Is Nothing) Then Exit Sub

        C_Progetto = 0#
        C_Sede = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        C_Valuta = 0#
        Call CaricaSedeAmm()
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        ' Focusing the site combo drops the project and currency ahead of a site choice.
        C_Valuta = 0#
        C_Progetto = 0#
        With DataCombo2
            ' Selects the whole text so typing replaces it.
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Handled = True stops the Enter key from being processed further by the box.
            eventArgs.Handled = True
            If IsNothing.IsNt(DataFine.Text) = True Then
                DataFine.Text = ""
                If IsNothing.IsNt(DataGrid1.Rows.Count) = False Then
                    ' Resume Next covers CurrentRow being Nothing when no row is selected, and it
                    ' stays active for the rest of the procedure.
                    On Error Resume Next
                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgv1 = DataGrid1.CurrentRow.Index
                End If
            Else
                Val_Data = DataFine.Text
                ' Formatta_data normalises Val_Data and sets valida; an invalid date empties both
                ' the box and the variable.
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataFine.Text = ""
                    Val_Data = ""
                Else
                    DataFine.Text = Val_Data

                    ' Val_Data becomes the day after the end date. For example, 31/01 gives day
                    ' 32, which DateSerial rolls over to 01/02.
                    Val_Data = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text) + 1)

                End If
            End If
        End If

    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' Records the scroll position and the selected row index before the row is processed.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNothing.IsNt(DataGrid1.Rows.Count) = False Then
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            ' Rows with an empty SezIva are not opened for correction.
            If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value) = True Then Exit Sub
            Call Close_rrcd()
            Me.Cursor = Cursors.AppStarting
            ' Errore is cleared first, so the form hides only if it is still False after the
            ' correction.
            Errore = False
            Call Correggi_Contabilità()
            Me.Cursor = Cursors.Default
            If Errore = True Then Exit Sub
            Me.Hide()
        End If

    End Sub

    Private Sub DataGrid1_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim key As String
        key = DataGrid1.Columns(e.ColumnIndex).Name
        If LCase(key) = "spunta" Then
            Dim Ch As Integer
            ' ControllaCheckCell supplies the integer tick value that is written to Spunta.
            Ch = ControllaCheckCell(DataGrid1, e.ColumnIndex)
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            ' The update applies to every partitadoppia row sharing the clicked row's
            ' idtransazione.
            sql = "update partitadoppia set Spunta=" & Ch
            sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
            Call EseguiSqlComm(sql)

            Call Ridimensiona()
        End If
    End Sub

End Class
