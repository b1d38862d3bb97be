' Partial form code that handles keys and clicks on its grids and description box, drilling from a
' grid row into a movement view and marking rows in a selection table. A double-click on DataGrid1
' copies the row's ids into shared variables and this form's date range into MovimentiFiltri_Pd.
' It then loads that form, hides this one and clears the variables. Ctrl+X and Ctrl+Z rewrite the
' Seleziona flag in PartitaDoppiaDiffCambi suffixed with NomePc, and each then calls
' RidimensionaDCambi. F12 resets row heights on both grids.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Imports System.Drawing.Printing

Imports System.Data.OleDb
Imports System.Management

Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

    Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick
        If DataGrid1 Is Nothing Then Exit Sub
        On Error Resume Next
        If IsNt((DataGrid1.Rows.Count)) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' PosDgv1 is zeroed first so that, under Resume Next, a failing CurrentRow read leaves it
        ' at the first row rather than at the previous position.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index


        ' Every id is reset before reading so a blank cell yields 0 or an empty badge instead of
        ' the value from the previously clicked row.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0

        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("IdSedeAmm").Value) Then
            Id_SedeAmm = DataGrid1.Rows(PosDgv1).Cells("IdSedeAmm").Value
        End If


        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("IdSedeCompetenza").Value) Then
            Id_SedeCompetenza = DataGrid1.Rows(PosDgv1).Cells("IdSedeCompetenza").Value
        End If


        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("IdValuta").Value) Then
            Id_Valuta = DataGrid1.Rows(PosDgv1).Cells("IdValuta").Value
        End If
        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("IDgruppo").Value) Then
            Id_gruppoMastro = DataGrid1.Rows(PosDgv1).Cells("idgruppo").Value
        End If

        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("IDContatto").Value) Then
            Id_Fornitore = DataGrid1.Rows(PosDgv1).Cells("IDContatto").Value
        End If
        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("Badge").Value) Then
            N_Badge = DataGrid1.Rows(PosDgv1).Cells("Badge").Value
        End If
        If Not IsNt(DataGrid1.Rows(PosDgv1).Cells("idprogettorendiconto").Value) Then
            Id_Progetto = DataGrid1.Rows(PosDgv1).Cells("idprogettorendiconto").Value
        End If
        ' The AppStarting cursor shows while the other form loads, and the Default cursor is
        ' restored at the end.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The target form gets this form's date range and fixed check states before LoadForm, so
        ' they are in place when it loads.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text

        MovimentiFiltri_Pd.Check10.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked


        TreatForms.LoadForm("MovimentiFiltri_Pd", True)

        Me.Hide()
        ' The ids are cleared after LoadForm returns, so a later open of the filter form does not
        ' inherit this row's values.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' As in the double-click handler, PosDgv1 stays 0 if CurrentRow cannot be read.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' F12 sets the row height for shown and new rows. Ctrl+[ or F3 shows the help text, because
        ' And binds tighter than Or, so F3 works without Ctrl.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' Setting RowTemplate covers rows added later, and the loop resizes rows already in
            ' the grid.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        ElseIf eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
            MsgBox(S_Info_DblClick() + vbCrLf + S_InfoCtrlZ_SelectAll() + vbCrLf + S_InfoCtrlX_UnSelectAll())

        Else
            On Error Resume Next
            If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
                On Error Resume Next
                ' Ctrl+X clears the flag on every row of the selection table, with no filter.
                sql = ""
                sql = "Update PartitaDoppiaDiffCambi" + NomePc + " set Seleziona = 0"
                cn.Execute(sql)
                RidimensionaDCambi()

            ElseIf eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
                On Error Resume Next
                ' Ctrl+Z first clears every flag, then sets it only on rows matching the active
                ' filters. With no filter set, every row is flagged.
                sql = "Update PartitaDoppiaDiffCambi" + NomePc + " set Seleziona = 0 "
                cn.Execute(sql)
                sql = "Update PartitaDoppiaDiffCambi" + NomePc + " set Seleziona = 1 "

                If Not IsNt(DataInizio.Text) And Not IsNt((DataFine.Text)) Then
                    ' The base statement has no "where", so the first filter added opens the
                    ' clause and each later one joins with "and". For example, with both dates and
                    ' C_Sede set, the statement becomes "set Seleziona = 1 where datatransazione
                    ' between ... and idsedecompetenza= ...".
                    If VB.InStr(1, sql, "where") Then
                        sql = sql + vbCrLf + " and "
                    Else
                        sql = sql + vbCrLf + " where "
                    End If
                    ' Both dates pass through StringaData before being placed in the statement,
                    ' and the range is added only when both boxes pass the IsNt test.
                    sql = sql + vbCrLf + " datatransazione between " & StringaData(DataInizio.Text) & " and " & _
                                                                             StringaData(DataFine.Text)

                End If

                If Not IsNt((C_Sede)) Then

                    If VB.InStr(1, sql, "where") Then
                        sql = sql + vbCrLf + " and "
                    Else
                        sql = sql + vbCrLf + " where "
                    End If

                    ' Filter values are concatenated directly into the statement text.
                    sql = sql + vbCrLf + " idsedecompetenza=  " & C_Sede

                End If
                If Not IsNt((C_Progetto)) Then
                    If VB.InStr(1, sql, "where") Then
                        sql = sql + vbCrLf + " and "
                    Else
                        sql = sql + vbCrLf + " where "
                    End If

                    sql = sql + vbCrLf + " idprogettorendiconto=  " & C_Progetto

                End If


                If Not IsNt((C_valuta)) Then
                    If VB.InStr(1, sql, "where") Then
                        sql = sql + vbCrLf + " and "
                    Else
                        sql = sql + vbCrLf + " where "
                    End If

                    sql = sql + vbCrLf + " idValuta=  " & C_valuta

                End If

                If Not IsNt((C_ContoF)) Then

                    If VB.InStr(1, sql, "where") Then
                        sql = sql + vbCrLf + " and "
                    Else
                        sql = sql + vbCrLf + " where "
                    End If

                    sql = sql + vbCrLf + " idconto=  " & C_ContoF

                End If
                If Not IsNt((C_Sede)) Then

                    If VB.InStr(1, sql, "where") Then
                        sql = sql + vbCrLf + " and "
                    Else
                        sql = sql + vbCrLf + " where "
                    End If

                    sql = sql + vbCrLf + "  (idsedecompetenza=  " & C_Sede & ")"

                End If
                ' The update runs only after every filter has been appended, and then
                ' RidimensionaDCambi is called, as after Ctrl+X.
                cn.Execute(sql)
                RidimensionaDCambi()


            Else
                ' Any other key leaves the handler without touching the table.
                Exit Sub
                Resume Next
            End If
        End If
    End Sub

    Private Sub DCDataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCDataGrid1.KeyUp
        On Error Resume Next
        If DCDataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' Same row-height reset as DataGrid1, but this grid has no other shortcuts.
            DCDataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DCDataGrid1.Rows
                r.Height = 19
            Next
        End If


    End Sub

    Private Sub Descrizione_Enter(eventSender As Object, eventArgs As EventArgs) Handles Descrizione.Enter
        With Descrizione
            ' Selecting the whole text on entry means typing replaces the description rather than
            ' appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Descrizione_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Enter and Keys.Tab have the values 13 and 9, the character codes of carriage return
        ' and tab, so the key codes can be compared with KeyAscii. Marking the event handled stops
        ' the character from entering the text box.
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True

            On Error Resume Next
            ' Focus moves to DCCommand2, and Resume Next ignores a failure if that control cannot
            ' take focus.
            Me.DCCommand2.Focus()

        End If


    End Sub


End Class
