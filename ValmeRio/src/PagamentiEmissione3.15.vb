' Drives edits on a grid of supplier payment details and saves status changes to the database.
' Starting a cell edit records the row, the column name, the cell's prior value and the row's
' contact id in shared form fields, and editing Stato reveals the CStato column. The combo-commit
' handler reads those fields, so CellBeginEdit must run before it. It writes the chosen status and
' recomputes Sepa flags over ADODB, then shows the status description in the grid and clears the
' shared fields. Grid data errors are suppressed.
Imports ADODB
Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when the edit began in CStato, and writes to the row saved in PosDgv3 rather than
    ''' the current row.
    ''' </summary>
    Private Sub ComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs)
        ApriDbSede.Stringa = "Row: " & DataGrid3.CurrentCell.RowIndex & ", Column: " & DataGrid3.CurrentCell.ColumnIndex
        On Error Resume Next
        Dim ComboBox1 As ComboBox
        ComboBox1 = sender
        If ComboBox1 Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        Dim idx As Integer
        idx = DataGrid3.CurrentRow.Index

        If DataGrid3.Columns("CStato") Is Nothing Then
        Else
            ' A value whose text is the bound row object's type name is ignored, so only a real
            ' status id is put into the SQL.
            If ComboBox1 IsNot Nothing And ComboBox1.SelectedValue.ToString IsNot Nothing Then
                If ComboBox1.SelectedValue.ToString Like "System.Data.DataRowView" Then

                Else
                    If NomeCellaAnagr = "CStato" Then
                        C_Stato = ComboBox1.SelectedValue.ToString
                        If IsNothing.IsNt(C_Stato) Then Exit Sub
                        ' This update runs before the transaction begins, so a later rollback at
                        ' L0 does not undo it.
                        sql = "UPDATE  FornitoriPreparaPagamentiManServer SET IdStato = " & C_Stato
                        sql = sql + vbCrLf + " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
                        cn.Execute(sql)

                        ' When IsNt reports no contact id, the contact and Sepa updates are
                        ' skipped and only the grid label is refreshed.
                        If IsNothing.IsNt((C_ContattoAnagr)) Then
                            GoTo LBLSTATI
                        End If


                        ' From here on, an error jumps to L0, which rolls back the contact and Sepa
                        ' updates and stops before the grid is changed.
                        On Error GoTo L0
                        cn.BeginTrans()
                        sql = "Update Contatti Set IdStato = " & C_Stato & " where IDContatto = " & C_ContattoAnagr
                        cn.Execute(sql)

                        ' Sets Sepa to 1 only where the currency is 1001 and the status is flagged
                        ' Sepa in Stati. The next statement sets 0 for every other row of the
                        ' supplier. A row with a null IdValuta matches no comparison with 1001, so
                        ' it needs the explicit IS NULL test to receive 0.
                        sql = "update FornitoriEmettiPagamenti   set Sepa = 1"
                        sql = sql + vbCrLf + "Where IdValuta = 1001  "
                        sql = sql + vbCrLf + "And  IdFornitore = " & C_ContattoAnagr
                        sql = sql + vbCrLf + "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
                        cn.Execute(sql)

                        sql = "update FornitoriEmettiPagamenti   set Sepa = 0"
                        sql = sql + vbCrLf + "Where IdFornitore = " & C_ContattoAnagr
                        sql = sql + vbCrLf + "And (NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
                        sql = sql + vbCrLf + "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "
                        cn.Execute(sql)

                        ' The same pair of updates is repeated on PagamentiDistintaDefinitiva,
                        ' inside the same transaction.
                        sql = "update PagamentiDistintaDefinitiva   set Sepa = 1"
                        sql = sql + vbCrLf + "Where IdValuta = 1001  "
                        sql = sql + vbCrLf + "And  IdFornitore = " & C_ContattoAnagr
                        sql = sql + vbCrLf + "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
                        cn.Execute(sql)

                        sql = "update PagamentiDistintaDefinitiva   set Sepa = 0"
                        sql = sql + vbCrLf + "Where IdFornitore = " & C_ContattoAnagr
                        sql = sql + vbCrLf + "And (NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
                        sql = sql + vbCrLf + "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "
                        cn.Execute(sql)
                        cn.CommitTrans()
                        ' The transaction is over, so a later error goes back to the next statement.
                        On Error Resume Next

' Also reached directly when there is no contact. The first field of the first row gives the
' description shown in the Stato cell.
LBLSTATI:
                        sql = "Select DescStato from Stati where IdStato = " & C_Stato
                        Dim rs0 As Recordset = rrcd0
                        OpenRSet(rrcd0, sql, cn, True)
                        If rs0.EOF = False Then
                            Dim Stato As String
                            Stato = rs0.Fields(0).Value
                            DataGrid3.Rows(PosDgv3).Cells("Stato").Value = Stato
                        End If
                        rs0.Close()
                        rs0 = Nothing

                        ' Clearing the shared values keeps a later commit from reusing them
                        ' without a fresh CellBeginEdit.
                        C_Stato = 0
                        C_ContattoAnagr = 0
                        RidimensionaAnagr()
                    End If
                End If
            End If

        End If
        On Error Resume Next
        Exit Sub
' Reached only through an error raised between BeginTrans and CommitTrans. It rolls back, shows
' the message and resets the shared ids, leaving the grid unchanged.
L0:
        Dim DescErrore As String = Err.Description
        cn.RollbackTrans()
        MsgBox(DescErrore)
        C_Stato = 0
        C_ContattoAnagr = 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' A single click opens editing only in the listed columns. Header clicks, which have a
    ''' negative column index, and all other columns do nothing.
    ''' </summary>
    Private Sub DataGrid3_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid3.CellClick
        On Error Resume Next
        If DataGrid3 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid3.Rows.Count) Then Exit Sub
        If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then Exit Sub
        Select Case DataGrid3.Columns(e.ColumnIndex).Name
            Case "Intestatario"
                DataGrid3.BeginEdit(True)
            Case "Sportello"
                DataGrid3.BeginEdit(True)
            Case "NomeSocietà"
                DataGrid3.BeginEdit(True)
            Case "Indirizzo"
                DataGrid3.BeginEdit(True)
            Case "Città"
                DataGrid3.BeginEdit(True)
            Case "StatoOProvincia"
                DataGrid3.BeginEdit(True)
            Case "CAP"
                DataGrid3.BeginEdit(True)
            Case "ABI"
                DataGrid3.BeginEdit(True)
            Case "Cab"
                DataGrid3.BeginEdit(True)
            Case "CCorrente"
                DataGrid3.BeginEdit(True)
            Case "Cin"
                DataGrid3.BeginEdit(True)
            Case "Iban"
                DataGrid3.BeginEdit(True)
            Case "SWIFT"
                DataGrid3.BeginEdit(True)
            Case "Banca"
                DataGrid3.BeginEdit(True)
            Case "Codicefiscale"
                DataGrid3.BeginEdit(True)
            Case "PartitaIva"
                DataGrid3.BeginEdit(True)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the exception for an invalid
    ''' cell value.
    ''' </summary>
    Private Sub DataGrid3_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid3.DataError
        Dim displayErrorDialogIfNoHandler As String = e.ToString
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Fills the shared fields that ComboBox_SelectionChangeCommitted later reads.
    ''' </summary>
    Private Sub DataGrid3_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid3.CellBeginEdit
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index

        NomeCellaAnagr = DataGrid3.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' SalvaValore keeps the cell's value from before the edit.
        SalvaValore = DataGrid3.Rows(PosDgv3).Cells(NomeCellaAnagr).Value
        ' The contact id comes from the idContatto column of the current row and is later used as
        ' IdFornitore in the Sepa updates.
        C_ContattoAnagr = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idContatto").Value
        ' Editing Stato makes the CStato column visible.
        If NomeCellaAnagr = "Stato" Then
            DataGrid3.Columns("CStato").Visible = True

        End If
    End Sub
End Class
