' Event handlers for the DataGrid2 grid on this form. A double-click stores the scroll position
' and the selected row in PosStart1 and PosDgv1, reads the row's idtransazione into N_riga, calls
' Visualizza and then moves focus to DCIvaTrattamento. A single click opens chosen columns for
' editing straight away and leaves the other columns to the grid's default handling. When an edit
' starts, the same position fields are refreshed and the cell's current value is kept in
' SalvaValore, where other code on the form can still read it.
Partial Class I_IvaIntra
    Inherits System.Windows.Forms.Form


    Private Sub DataGrid2_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid2.DoubleClick
        With DataGrid2
            If IsNt(.Rows.Count) = True Then
                Exit Sub
            End If
            ' From here on errors are skipped, so a missing current row or an unreadable cell
            ' leaves PosDgv1 and N_riga at the 0 they are set to just before each read, instead of
            ' raising.
            On Error Resume Next
            PosStart1 = .FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = .CurrentRow.Index  'riferimento alla riga selezionata

            Cursor = Cursors.Default
            N_riga = 0
            N_riga = .Rows(.CurrentRow.Index).Cells("idtransazione").Value
            ' Visualizza runs only when IsNt does not flag N_riga, so a row without a usable
            ' transaction id does nothing.
            If IsNt(N_riga) = True Then
                Exit Sub
            End If
            Call Visualizza()
            Cursor = Cursors.Default
            DCIvaTrattamento.Focus()
        End With
    End Sub

    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        With DataGrid2
            ' F12 changes only the row template, which the grid applies to rows it creates later,
            ' not to rows already on screen.
            If eventArgs.KeyCode = Keys.F12 Then
                .RowTemplate.Height = 19
            End If
        End With
    End Sub

    Private Sub DataGrid2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        With DataGrid2
            If IsNt(.Rows.Count) = True Then Exit Sub
            Dim NomeDgv As String = .Columns(e.ColumnIndex).Name

            ' Lookup and id columns exit without opening an editor, so a click there keeps the
            ' grid's default behaviour.
            If NomeDgv Like "budgetitem" Then
                Exit Sub
            End If

            If NomeDgv Like "NomeConto" Then
                Exit Sub
            End If

            If NomeDgv Like "idContatto" Then
                Exit Sub
            End If
            If NomeDgv Like "idsedecompetenza" Then
                Exit Sub
            End If
            'IdValuta
            If NomeDgv Like "idconto" = True Or NomeDgv Like "IdValuta" Or NomeDgv Like "idprogetto" Or
                NomeDgv Like "idProgettoRendiconto" Then
                Exit Sub
            End If
            'Idprogettoadmin
            If NomeDgv Like "Idprogettoadmin" = True Or NomeDgv Like "Badge " Then
                Exit Sub
            End If

            ' The columns from here down to NrRes/NrPr open their editor on the first click with
            ' the text selected (BeginEdit(True)), instead of waiting for a second click.
            If NomeDgv Like "tassoCambio" Then
                .BeginEdit(True)
                Exit Sub
            End If

            If NomeDgv Like "Description" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "Ref_Nr" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "ImportoDepositi" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "ImportoPrelievi" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "euroDepositi" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "euroPrelievi" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "DataReport" Then
                .BeginEdit(True)
                Exit Sub
            End If

            If NomeDgv Like "numerofatturaacquisto" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "datafattura" Then
                .BeginEdit(True)
                Exit Sub
            End If

            ' NrPr is compared with = and must match exactly, while NrRes goes through Like.
            If NomeDgv Like "NrRes" Or NomeDgv = "NrPr" Then
                .BeginEdit(True)
                Exit Sub
            End If
            If NomeDgv Like "Spunta" Then
                Exit Sub
            End If

        End With
    End Sub

    Private Sub DataGrid2_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit
        ' Editing can start without a double-click, so the position is captured here as well.
        ' PosDgv1 then picks the row whose value is saved below.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index  'riferimento alla riga selezionata
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index

        ' A row without an idTransazione returns before the reset, so SalvaValore keeps whatever
        ' it held from the previous edit.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) = True Then
            Exit Sub
        End If
        Dim NomeDgv As String = DataGrid2.Columns(e.ColumnIndex).Name
        On Error Resume Next
        ' Reset first so that if the cell value cannot convert to String, as with DBNull, the
        ' skipped error leaves SalvaValore empty instead of the value from the previous edit.
        SalvaValore = Nothing
        SalvaValore = DataGrid2.Rows(PosDgv1).Cells(NomeDgv).Value
    End Sub

End Class
