' Handles clicks, edit starts and data errors on the DataGrid1 grid. Clicking one of several named
' columns starts editing at once. Clicking the spunta column writes that row's check value
' straight to the accounting table by transaction id, then re-lays out the form, unless an error
' filter checkbox is ticked. Before an edit starts, the current row, scroll position, transaction
' number, site and the cell's prior value go into form-level fields that later code can compare
' against.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        'Questa if mi aiuta a verificare se dopo un filtro ho risultati, altrimenti esce senza fare nulla
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Dim c_Col As String = DataGrid1.Columns(e.ColumnIndex).Name

        ' BeginEdit(True) enters edit mode on the first click and selects the cell's text, so the
        ' user can type over it at once.
        If c_Col = "Datareport" Or c_Col = "Description" Then
            DataGrid1.BeginEdit(True)
        ElseIf c_Col = "Ref_Nr" Or c_Col = "DataFattura" Or c_Col = "NumeroFatturaAcquisto" Then
            DataGrid1.BeginEdit(True)
        ElseIf c_Col = "NrRes" Or c_Col Like "NrPr" Then
            DataGrid1.BeginEdit(True)
        ElseIf c_Col = "Badge" Then
            DataGrid1.BeginEdit(True)
        ElseIf LCase(c_Col) = "spunta" Then
            ' Header clicks arrive with RowIndex -1, so they never toggle or save a check.
            If e.RowIndex < 0 Then Exit Sub
            ' While any error filter is ticked, clicks on the check column are not saved.
            If CheckErrT.CheckState = CheckState.Checked Or
               CheckErr1.CheckState = CheckState.Checked Or
               CheckErr2.CheckState = CheckState.Checked Or
               CheckErr3.CheckState = CheckState.Checked Or
               CheckErr4.CheckState = CheckState.Checked Or
               CheckErr5.CheckState = CheckState.Checked Or
               CheckErr6.CheckState = CheckState.Checked Or
               CheckErr7.CheckState = CheckState.Checked Or
               CheckErr8.CheckState = CheckState.Checked Or
               CheckErr9.CheckState = CheckState.Checked Or
               CheckErr11.CheckState = CheckState.Checked Or
               CheckErr10.CheckState = CheckState.Checked Then
                Exit Sub
            End If
            ' This result becomes the value written to the Spunta field below.
            Dim Sino As Integer = CaricaValoriControlli.ControllaCheckCell(DataGrid1, e.ColumnIndex)
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            sql = "update " & NomeContabilità & " set Spunta= " & Sino
            sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
            ' Err is cleared first so that only a failure of Execute is reported; the failure also
            ' stops the code before the layout refresh.
            Err.Clear()
            cn.Execute(sql)
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            On Error Resume Next
            ' CheckBox5 or CheckBox6 ticked selects RidimensionaLoco; otherwise Ridimensiona runs.
            If CheckBox5.CheckState = CheckState.Checked Or
                                CheckBox6.CheckState = CheckState.Checked Or
                                CheckBox6.CheckState = CheckState.Checked Then
                RidimensionaLoco()
            Else
                Ridimensiona()
            End If
        End If
    End Sub
    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError

        Dim errore As String = e.ToString
        ' ThrowException = False stops the grid from raising its default error for a bad cell
        ' value.
        e.ThrowException = False
    End Sub

    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        'Salvo il valore originario delle celle cliccate perché dopo che il database mi aggiorna, 
        'non posso più accedere a quelli originali e viene fuori un casino
        'in caso di nessuna modifica lo uso come paragone

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1
        ' Rows with no transaction number, or a negative one, leave N_transizione, Sede_Passaggio
        ' and SalvaValore holding their earlier values.
        If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 Then Exit Sub
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        Dim c_Col As String
        c_Col = DataGrid1.Columns(e.ColumnIndex).Name

        On Error Resume Next
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(c_Col).Value
    End Sub

End Class
