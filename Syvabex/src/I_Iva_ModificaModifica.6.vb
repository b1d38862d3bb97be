' Handles events for the DataGrid2 grid and the Command4 close button. A double-click reads the
' current row's idtransazione into N_riga, calls Visualizza, then moves focus according to C_tipo.
' A single click on certain columns opens that cell for editing straight away. Whenever an edit
' starts, the scroll position, the current row and the cell's old value are stored in form-level
' fields.
Imports Microsoft.Win32
Imports System.Data.SqlClient

Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form


    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click

        On Error Resume Next

        Close()

    End Sub

    Private Sub DataGrid2_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If

        On Error Resume Next

        ' PosStart1 and PosDgv1 are form-level fields that the CellBeginEdit handler below also
        ' writes.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        Cursor = System.Windows.Forms.Cursors.Default
        ' N_riga is set to zero first so that, if reading the cell fails under On Error Resume
        ' Next, it does not keep the previous row's id.
        N_riga = 0
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
        If IsNt(N_riga) Then Exit Sub

        Visualizza()

        Cursor = System.Windows.Forms.Cursors.Default

        ' When C_tipo is below 90, focus goes to DCIvaTrattamento; at 90 or above, it goes to
        ' DescrizioneRiga.
        If C_tipo < 90 Then
            DCIvaTrattamento.Focus()
        Else
            DescrizioneRiga.Focus()
        End If

    End Sub


    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub
    Private Sub DataGrid2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick

        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        ' Columns are matched by Name, not by header text. None of these patterns contains a
        ' wildcard character, so each Like compares against one fixed name.
        Dim NomeColonna As String = DataGrid2.Columns(e.ColumnIndex).Name

        ' The columns tested in this first group exit without any action and keep the grid's
        ' default click behaviour.
        If NomeColonna Like "budgetitem" Then
            Exit Sub

        End If

        If NomeColonna Like "NomeConto" Then
            Exit Sub
        End If

        If NomeColonna Like "idContatto " Then Exit Sub

        If NomeColonna Like "idsedecompetenza" Then Exit Sub
        If NomeColonna Like "idconto" Or NomeColonna Like "IdValuta" Or NomeColonna Like "idprogetto" Or NomeColonna Like "idProgettoRendiconto" Then
            Exit Sub
        End If

        If NomeColonna Like "Idprogettoadmin" Or
            NomeColonna Like "Badge " Then
            Exit Sub
        End If

        ' For the columns from here on, BeginEdit(True) enters edit mode on a single click and
        ' selects the cell's whole content.
        If NomeColonna Like "tassoCambio" Then
            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        If NomeColonna Like "Description" Then
            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        If NomeColonna Like "Ref_Nr" Then
            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        If NomeColonna Like "ImportoDepositi" Then
            DataGrid2.BeginEdit(True)
            Exit Sub

        End If
        If NomeColonna Like "ImportoPrelievi" Then
            DataGrid2.BeginEdit(True)
            Exit Sub

        End If
        If NomeColonna Like "euroDepositi" Then
            DataGrid2.BeginEdit(True)
            Exit Sub
        End If
        If NomeColonna Like "euroPrelievi" Then
            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        If NomeColonna Like "DataReport" Then

            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        If NomeColonna Like "numerofatturaacquisto" Then

            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        If NomeColonna Like "datafattura" Then

            DataGrid2.BeginEdit(True)
            Exit Sub
        End If


        If NomeColonna Like "NrRes" Or NomeColonna = "NrPr" Then

            DataGrid2.BeginEdit(True)
            Exit Sub
        End If

        ' Spunta, and any column not named above, ends the handler without starting an edit.
        If NomeColonna Like "Spunta" Then
            Exit Sub
        End If

    End Sub

    Private Sub DataGrid2_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit

        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index

        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index

        ' When IsNt is true for the row's idTransazione, the handler exits before SalvaValore is
        ' set, so SalvaValore keeps its earlier value.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then
            Exit Sub
        End If

        Dim NomeColonna As String = DataGrid2.Columns(e.ColumnIndex).Name

        On Error Resume Next

        ' SalvaValore takes the value the cell held before editing, read from row PosDgv1 in the
        ' column being edited.
        SalvaValore = DataGrid2.Rows(PosDgv1).Cells(NomeColonna).Value

    End Sub

End Class
