' Handles clicks on the DataGridAICS grid. A single click on an editable column opens the cell for
' editing, while a click on the Spunta column writes that check value to the table named by
' NomeContabilità and then calls RidimensionaAICS. A double click, only when NomeContabilità is
' partitadoppia, copies the row's transaction number and site into shared fields and runs
' Correggi_Contabilità, hiding the form when it succeeds. Both handlers first save the scroll and
' row positions in PosStartAICS and PosDgvAICS.
Imports System.Data.OleDb
Partial Friend Class MovimentiFiltri_Pd
  Inherits System.Windows.Forms.Form

  Private Sub DataGridAICS_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridAICS.CellMouseClick

    On Error Resume Next

    If DataGridAICS Is Nothing Then
      Exit Sub
    End If


    If IsNothing.IsNt(DataGridAICS.Rows.Count) Then
      Exit Sub
    End If

    Dim NomeCampo As String

    NomeCampo = DataGridAICS.Columns(e.ColumnIndex).Name

    If NomeCampo = "DataTransazione" Or NomeCampo = "Datareport" Or NomeCampo = "Description" Then
      ' BeginEdit(True) selects the cell's whole text, and the handler returns before the check
      ' logic below.
      DataGridAICS.BeginEdit(True)
      Exit Sub
    End If


    If NomeCampo = "Ref_Nr" Or NomeCampo = "DataFattura" Or NomeCampo = "NumeroFatturaAcquisto" Then
      DataGridAICS.BeginEdit(True)
      Exit Sub
    End If


    If NomeCampo = "NrRes" Or NomeCampo = "NrPr" Then
      DataGridAICS.BeginEdit(True)
      Exit Sub
    End If

    If NomeCampo = "Badge" Then
      DataGridAICS.BeginEdit(True)
      Exit Sub
    End If


    ' Only this test ignores letter case, so "Spunta" and "spunta" both match.
    If LCase(NomeCampo) <> "spunta" Then
      Exit Sub
    End If
    If e.RowIndex < 0 Then Exit Sub


    Dim check As Integer

    check = ControllaCheckCell(DataGridAICS, e.ColumnIndex)

    PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
    PosDgvAICS = DataGridAICS.CurrentRow.Index

    sql = "update " + NomeContabilità + " set Spunta= " & check

    'condizione
    Err.Clear()
    ' The update is filtered by the current row's idtransazione, so it changes only rows with that
    ' id.
    sql = sql & vbCrLf & " where  idtransazione=" & DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idtransazione").Value
    cn.Execute(sql)
    If Err.Number <> 0 Then
      MsgBox(Err.Description)
      Exit Sub
    End If

    On Error Resume Next

    RidimensionaAICS()


  End Sub

  Private Sub DataGridAICS_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGridAICS.DoubleClick

    On Error Resume Next

    Me.Cursor = Cursors.Default

    If LCase(NomeContabilità) <> "partitadoppia" Then Exit Sub

    If IsNothing.IsNt(DataGridAICS.Rows.Count) Then
      Exit Sub
    End If

    On Error Resume Next

    PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
    PosDgvAICS = DataGridAICS.CurrentRow.Index

    C_rig = PosDgvAICS

    If IsNothing.IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub

    ' A negative transaction number stops the double click before any shared field is set.
    If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value < 0 Then Exit Sub

    N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value

    Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

    If IsNothing.IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("SezIva").Value) Then

      Errore = False
      Err.Clear()

      Correggi_Contabilità()

      ' On failure the grid goes back into edit mode and Ripeti is False; on success Ripeti
      ' becomes True and the form hides.
      If Errore = True Or Err.Number <> 0 Then
        DataGridAICS.BeginEdit(True)
        Ripeti = False
        Exit Sub
      End If

      Ripeti = True
      Me.Hide()
    End If


  End Sub
End Class
