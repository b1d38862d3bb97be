' Handles keyboard and focus events for the currency box, the start-date box and the check grid of
' the expense split form. The currency box writes the chosen value into the shared C_Valuta
' filter. Enter in a box moves focus on to the next field. The check grid's key handler stores its
' scroll and row position in PosStart1 and PosDgv1.
Partial Friend Class Movimenti_Ripartizione2
    Inherits System.Windows.Forms.Form

    Private Sub DCValute_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCValute.Enter
        With DCValute
            ' Selecting the whole text on entry lets the next keystroke replace the old value.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DCValute_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DCValute.KeyPress
        ' Code 13 is Enter. Marking it handled keeps the box from processing the key itself.
        If Asc(eventArgs.KeyChar) = 13 Then
            eventArgs.Handled = True
            DataCombo1.Focus()
        End If
    End Sub
    Private Sub DCValute_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCValute.KeyUp
        ' Delete without Shift clears the currency filter.
        If eventArgs.Shift = 0 And eventArgs.KeyCode = Keys.Delete Then
            C_Valuta = 0
            DCValute.Text = ""
        End If
    End Sub
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        ' With no selected value, C_Valuta keeps its previous filter.
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
    End Sub
    ''' <summary>
    ''' Keeps the check grid's scroll position for the next refresh; F12 resets the row height and
    ''' F3 shows the help, as on the other two grids.
    ''' </summary>
    Private Sub DataGridContollo_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGridContollo.KeyUp
        ' If CurrentRow is Nothing, its Index fails. With errors resumed, PosDgv1 then keeps its
        ' old value.
        On Error Resume Next
        If IsNt(DataGridContollo.Rows.Count) Then Exit Sub
        PosStart1 = DataGridContollo.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridContollo.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            DataGridContollo.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridContollo.Rows
                r.Height = 19
            Next
        ElseIf eventArgs.KeyCode = Keys.F3 Then
            MsgBox(S_Info_DblClick())
        End If
    End Sub
    Private Sub DataInizio_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataInizio_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim Cancel As Boolean
        If Asc(eventArgs.KeyChar) = 13 And Not IsNt(DataInizio.Text) Then
            Val_Data = DataInizio.Text
            Formatta_data(Val_Data, Cancel)
            ' Only when Formatta_data sets Cancel to True is the text replaced with Val_Data and
            ' focus moved to DataFine. Otherwise the typed text stays and focus does not move.
            If Cancel = True Then
                DataInizio.Text = Val_Data
                DataFine.Focus()
            End If
        End If
    End Sub
End Class
