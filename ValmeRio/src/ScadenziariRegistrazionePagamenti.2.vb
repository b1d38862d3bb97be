' Event handlers for a form that lists supplier payment instalments from the fornitoripagamenti
' table and lets the user mark rows through the Seleziona column. Cell clicks and keyboard
' shortcuts write Seleziona straight to the database with SQL, then call Ridimensiona and
' CalcolaTotale. Ctrl+Z also splits each partly paid instalment into a paid part and a new,
' selected remainder row. Each handler first records the scroll position in PosStart1 and the
' current row in PosDgv1 and C_rig, which are shared form-level fields.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form

    Private Sub Check1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Check1.Click
        Ridimensiona()
    End Sub

    Private Sub Command8_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub


    ''' <summary>
    ''' Before an edit starts, this stores the grid position and keeps the cell's previous value in
    ''' SalvaValore and the row's ImportoPagamentoVal in SalvaValoreVal.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1
        ' If the row's ID is IsNt, nothing is saved, so SalvaValore and SalvaValoreVal keep
        ' whatever earlier values they held.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value) Then Exit Sub
        Dim NomeCampo As String
        NomeCampo = DataGrid1.Columns(e.ColumnIndex).Name
        ' Errors are ignored from here on, so a missing ImportoPagamentoVal column does not stop
        ' the edit.
        On Error Resume Next
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value
        SalvaValoreVal = DataGrid1.Rows(PosDgv1).Cells("ImportoPagamentoVal").Value
    End Sub

    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Dim NomeCampo As String
        NomeCampo = DataGrid1.Columns(e.ColumnIndex).Name

        ' The pagamento column goes straight into edit mode on a single click.
        If LCase(NomeCampo) = "pagamento" Then
            DataGrid1.BeginEdit(True)
        End If

        If LCase(NomeCampo) = "seleziona" Then
            Dim i As Int32
            ' ControllaCheckCell supplies the new Seleziona value. A negative result is stored as
            ' 1; for example, -1 becomes 1.
            i = ControllaCheckCell(DataGrid1, e.ColumnIndex)
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            C_rig = DataGrid1.CurrentRow.Index

            N_riga = 0
            N_riga = DataGrid1.Rows(C_rig).Cells("id").Value
            PosDgv1 = DataGrid1.CurrentRow.Index
            If i < 0 Then i = 1
            ' The update targets a single row, keyed by the id read from the clicked row.
            sql = "update " & "fornitoripagamenti" & " set " & "Seleziona" & "= " & i
            sql = sql & vbCrLf &
                " where  id=" & N_riga
            cn.Execute(sql)
            Ridimensiona()
            CalcolaTotale()
        End If
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
            ' F12 clears the auto-filter and sets the template height and every existing row back
            ' to 19 pixels.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
            ' Ctrl+[ or F3 shows a message describing the Ctrl+Z and Ctrl+X shortcuts.
            If (eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets) Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll() & vbCrLf)
            End If
            On Error Resume Next
            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            ' Ctrl+Z walks every grid row, from index 0 up to the count captured in Reof before
            ' the loop.
            If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
                Ridimensiona()
                On Error Resume Next
                C_rig = 0
                Reof = 0
                Reof = DataGrid1.Rows.Count
                Do Until C_rig = Reof
                    ' Only rows with an unpaid balance are selected: ImportoPagamento is greater
                    ' than ImportoPagato, or ImportoPagato is null.
                    sql = "update fornitoripagamenti  set seleziona = 1 where  id = " & DataGrid1.Rows(C_rig).Cells("id").Value
                    sql = sql & vbCrLf & " and (  ImportoPagamento > ImportoPagato or ImportoPagato is null)"
                    EseguiSqlComm(sql)
                    ' When a paid amount exists, the instalment is split. rrcd0 holds the original
                    ' row, and rrcd1 opens on id = 0 only to have a recordset for AddNew.
                    If Not IsNt(DataGrid1.Rows(C_rig).Cells("ImportoPagato").Value) Then
                        If Not IsNt(DataGrid1.Rows(C_rig).Cells("ImportoPagamento").Value - DataGrid1.Rows(C_rig).Cells("ImportoPagato").Value) Then
                            With rrcd0
                                .Open("select * from fornitoripagamenti    where id = " & DataGrid1.Rows(C_rig).Cells("id").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                rrcd1.Open("select * from fornitoripagamenti    where id = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                If Not .EOF Then
                                    rrcd1.AddNew()
                                    ' The new row carries the remainder, ImportoPagamento minus
                                    ' ImportoPagato. For example, 1000 due with 400 paid gives a
                                    ' new selected row of 600, and the original row becomes 400
                                    ' and is deselected.
                                    rrcd1.Fields("ImportoPagamento").Value = DataGrid1.Rows(C_rig).Cells("ImportoPagamento").Value - DataGrid1.Rows(C_rig).Cells("ImportoPagato").Value
                                    rrcd1.Fields("idDebito").Value = .Fields("idDebito").Value
                                    rrcd1.Fields("idFornitore").Value = .Fields("idFornitore").Value
                                    ' NrRate and RataNr are each set one higher than on the
                                    ' original row. All links to debt, supplier, bank, project and
                                    ' site are copied unchanged.
                                    rrcd1.Fields("NrRate").Value = .Fields("NrRate").Value + 1
                                    rrcd1.Fields("RataNr").Value = .Fields("RataNr").Value + 1
                                    rrcd1.Fields("iddata").Value = .Fields("iddata").Value
                                    rrcd1.Fields("DataPagamento").Value = .Fields("DataPagamento").Value
                                    rrcd1.Fields("Note").Value = .Fields("Note").Value
                                    rrcd1.Fields("IDPagamento").Value = .Fields("IDPagamento").Value
                                    rrcd1.Fields("IdBanca").Value = .Fields("IdBanca").Value
                                    rrcd1.Fields("idprogettorendiconto").Value = .Fields("idprogettorendiconto").Value
                                    rrcd1.Fields("idtransazione").Value = .Fields("idtransazione").Value
                                    rrcd1.Fields("idsede").Value = .Fields("idsede").Value
                                    rrcd1.Fields("NumeroFattura").Value = .Fields("NumeroFattura").Value
                                    rrcd1.Fields("Bloccata").Value = .Fields("Bloccata").Value
                                    rrcd1.Fields("Riba").Value = 0
                                    rrcd1.Fields("presentata").Value = 0
                                    rrcd1.Fields("Seleziona").Value = 1
                                    ' Err is cleared first so that any non-zero number afterwards
                                    ' comes from this Update alone. On failure the insert is
                                    ' cancelled and the original row is left as it was.
                                    Err.Clear()
                                    rrcd1.Update()
                                    If Err.Number <> 0 Then
                                        rrcd1.CancelUpdate()
                                    Else
                                        .Fields("ImportoPagamento").Value = DataGrid1.Rows(C_rig).Cells("ImportoPagato").Value
                                        .Fields("Seleziona").Value = 0
                                        .Update()
                                    End If


                                End If
                                ' Both recordsets are closed on every pass, because the next row
                                ' reopens the same ADO objects, and opening a Recordset that is
                                ' already open raises an error.
                                rrcd1.Close()
                                .Close()
                            End With
                        End If
                    End If
                    C_rig = C_rig + 1
                Loop
                Ridimensiona()
                CalcolaTotale()

            End If

            ' Ctrl+X sets Seleziona to 0 for every listed row, whatever its amounts.
            If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
                On Error Resume Next
                C_rig = 0
                Reof = 0
                Reof = DataGrid1.Rows.Count
                Do Until C_rig = Reof
                    EseguiSqlComm(" update fornitoripagamenti  set seleziona = 0 where id = " & DataGrid1.Rows(C_rig).Cells("id").Value)
                    C_rig = C_rig + 1
                Loop
                Ridimensiona()
                CalcolaTotale()
            End If
        End If


    End Sub

    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim str As String
        str = e.ToString
        ' Grid data errors are swallowed, so the control does not raise them for bad cell values.
        e.ThrowException = False
    End Sub
End Class
