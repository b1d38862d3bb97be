' Decides which DataGrid2 cells enter edit mode on a mouse click, and records where the grid stood
' and what the cell held before an edit begins. The click handler calls BeginEdit(True) only for a
' fixed set of column names. That call raises CellBeginEdit, which stores the scroll row in
' PosStart1, the current row index in PosDgv1 and the cell's old value in SalvaValore.
Partial Class I_Iva
    Inherits System.Windows.Forms.Form

    Private Sub DataGrid2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        Dim Ctl As String = DataGrid2.Columns(e.ColumnIndex).Name

        ' Matching is by column name; budgetitem, Spunta and the listed id columns end without
        ' BeginEdit, so a click there starts no edit.
        If Ctl Like "budgetitem" Then
        ElseIf Ctl Like "NomeConto" Then
            Exit Sub
        ElseIf Ctl Like "idContatto " Then
            Exit Sub
        ElseIf Ctl Like "idsedecompetenza" Then
            Exit Sub
        ElseIf Ctl Like "idconto" Or Ctl Like "IdValuta" Or Ctl Like "idprogetto" Or Ctl Like "idProgettoRendiconto" Then
            Exit Sub
        ElseIf Ctl Like "Idprogettoadmin" Or Ctl Like "Badge " Then
            Exit Sub
        ElseIf Ctl Like "tassoCambio" Then
            ' BeginEdit(True) opens the editor with the cell text selected and raises
            ' CellBeginEdit below.
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "Description" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "Ref_Nr" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "ImportoDepositi" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "ImportoPrelievi" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "EuroDepositi" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "EuroPrelievi" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "DataReport" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "numerofatturaacquisto" Then
            DataGrid2.BeginEdit(True)
        ElseIf LCase(Ctl) Like "datafattura" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "NrRes" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "NrPr" Then
            DataGrid2.BeginEdit(True)
        ElseIf Ctl Like "Spunta" Then
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DataGrid2_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit
        Dim Ctl As String
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index

        ' When IsNt holds for the row's idTransazione, SalvaValore is left as it was.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub

        Ctl = DataGrid2.Columns(e.ColumnIndex).Name

        ' If reading the cell fails, SalvaValore keeps its previous value.
        On Error Resume Next
        SalvaValore = DataGrid2.Rows(PosDgv1).Cells(Ctl).Value
    End Sub

End Class
