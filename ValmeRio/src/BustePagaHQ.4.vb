' Writes edits made in the DGBustaPaga grid back to the TempLggBusta table that carries the NomePc
' suffix, then calls the refresh routines. Each write opens the shared recordset rrcd1 with a
' keyset cursor and a pessimistic lock on the one row chosen by idTransazione, sets its single
' field, updates and closes it, so rrcd1 has to be closed before it is opened again. PosDgv1, sql
' and SalvaValore are form-level state shared with other members. SalvaValore is put back into the
' cell when an edit is refused or fails, and it is cleared once an edit is handled. The other
' handlers silence grid data errors, reset row heights on F12 and copy a check box state into
' ScadenziarioYN.
Imports ADODB
Partial Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    Private Sub DGBustaPaga_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGBustaPaga.CellEndEdit
        If DGBustaPaga Is Nothing Then Exit Sub

        If IsNt(DGBustaPaga.Rows.Count) Then Exit Sub

        If IsNt(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        ' The row index is saved in PosDgv1 here, and every later read and write in this handler
        ' uses PosDgv1 rather than CurrentRow.
        PosDgv1 = DGBustaPaga.CurrentRow.Index

        Dim NomeColonna = DGBustaPaga.Columns(e.ColumnIndex).Name
        Dim IndiceColonna As Integer = e.ColumnIndex
        ' Only Description, Ref_Nr, Dare, Avere, NrRes, Quantita and NrPr get past this block. Any
        ' other column leaves the handler with no write and no refresh, and SalvaValore is not
        ' cleared on that path.
        Select Case NomeColonna
            Case "Description"

            Case "Ref_Nr"
            Case "Dare"
                sql = sql & vbCrLf & " , B.ImportoDepositi AS Dare"

            Case "Avere"
                sql = sql & vbCrLf & " , B.ImportoPrelievi AS Avere"
            Case "NrRes", "Quantita", "NrPr", "Description"
            Case Else
                Exit Sub
        End Select

        ' Quantita is kept only on rows whose Ordine is 1, 2 or 10. For example, Ordine 5 puts 0
        ' back in the cell and writes nothing. Ordine 1 with an empty cell shows 1 and stores 1.
        ' Ordine 1 with 3 typed also stores 1, because the write below sets the field to 1
        ' whatever was typed.
        If NomeColonna = "Quantita" Then

            Dim Quantita1 As Object = DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value
            If Not (DGBustaPaga.Rows(PosDgv1).Cells("Ordine").Value = 10) And Not (DGBustaPaga.Rows(PosDgv1).Cells("Ordine").Value = 1) And Not (DGBustaPaga.Rows(PosDgv1).Cells("Ordine").Value = 2) Then
                DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value = 0
                SalvaValore = ""
                Exit Sub

            Else
                If IsNt(Quantita1) Then
                    DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value = 1
                    sql = " Update TempLggBusta" & NomePc
                    sql = sql & " SET " & NomeColonna & " = 1"
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    cn.Execute(sql)

                    SalvaValore = ""

                    Exit Sub
                End If


            End If

            ' After this write the Quantita path goes on through the checks below. No later write
            ' block matches Quantita, so it goes straight to the error check and the refresh
            ' calls.
            Dim rs As ADODB.Recordset = rrcd1
            sql = "Select  " & NomeColonna & " from TempLggBusta" & NomePc
            sql = sql & vbCrLf & " where  idTransazione=" _
                & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rs.Fields(0).Value = 1
            rs.Update()
            rs.Close()

        End If

        ' A DBNull cell is not written: the earlier value held in SalvaValore goes back into the
        ' cell and the refresh is skipped.
        If IsDBNull(DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value) Then
            DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
            SalvaValore = ""

            Exit Sub

        Else
            '    Se Ë Numrico Allora lo converto in Valuta
            Dim Sstring As String = ""
            Sstring = CStr(DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value)
            ' Numeric text passes through Decimal except for Description, Ref_Nr and NrPr, so a
            ' reference typed as "007" is saved as typed.
            If IsNumeric(Sstring) And Not (NomeColonna = "Description" Or NomeColonna = "Ref_Nr" Or NomeColonna = "NrPr") Then
                Dim Importo As Decimal
                ' CDec follows the current culture. With a dot as decimal separator, "0012.5"
                ' becomes 12.5 and is saved as "12.5". Decimal keeps its scale, so "12.50" stays
                ' "12.50". Text that is not numeric is passed on unchanged.
                Importo = CDec(Sstring)
                Sstring = CStr(Importo)
            End If
            If IsDBNull(Sstring) Then
                DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                SalvaValore = ""

                Exit Sub
            Else
                ' Dare and Avere skip the IsNt check below, so they are written even in cases
                ' where that check would stop the other columns.
                If NomeColonna = "Dare" Or NomeColonna = "Avere" Then
                Else
                    If IsNt(Sstring) Then
                        DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                        SalvaValore = ""

                        Exit Sub
                    End If
                End If

                ' Aggiorno le Lines,Il Balance e Ridimensiono
                If NomeColonna = "Dare" Then
                    ' Dare is stored in ImportoDepositi and Avere in ImportoPrelievi. Both writes
                    ' run before On Error Resume Next, so an error in them is not caught by the
                    ' Err check further down.
                    sql = sql & vbCrLf & " , B.ImportoDepositi AS Dare"
                    Dim rs As ADODB.Recordset = rrcd1
                    sql = "Select  ImportoDepositi from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    rs.Fields(0).Value = Sstring
                    rs.Update()
                    rs.Close()
                End If

                If NomeColonna = "Avere" Then
                    sql = sql & vbCrLf & " , B.ImportoPrelievi AS Avere"
                    Dim rs As ADODB.Recordset = rrcd1
                    sql = "Select  ImportoPrelievi from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    rs.Fields(0).Value = Sstring
                    rs.Update()
                    rs.Close()
                End If

                ' From here on, any error in the writes lets execution go on, and a failed open or
                ' update is checked before the refresh calls.
                On Error Resume Next
                If NomeColonna Like "Description" Then
                    ' The text is cut to 60 characters before it is trimmed, so a 70-character
                    ' entry keeps its first 60 characters and then loses spaces at either end.
                    ' Ref_Nr and NrPr do the same with 50 and 20 characters.
                    Dim Description As String = Trim(Microsoft.VisualBasic.Left(Sstring, 60))
                    Dim rs As ADODB.Recordset = rrcd1
                    sql = "Select  " & NomeColonna & " from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    rs.Fields(0).Value = Description
                    rs.Update()
                    rs.Close()
                End If

                If NomeColonna Like "Ref_Nr" Then
                    Dim Ref_Nr As String = Trim(Microsoft.VisualBasic.Left(Sstring, 50))
                    Dim rs As ADODB.Recordset = rrcd1
                    sql = "Select  " & NomeColonna & " from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If IsDBNull(Ref_Nr) Then
                        Ref_Nr = ""
                    End If
                    rs.Fields(0).Value = Ref_Nr
                    rs.Update()
                    rs.Close()
                End If

                If NomeColonna Like "NrPr" Then
                    Dim NrPr As String = Trim(Microsoft.VisualBasic.Left(Sstring, 20))
                    Dim rs As ADODB.Recordset = rrcd1
                    sql = "Select  " & NomeColonna & " from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If IsDBNull(NrPr) Then
                        NrPr = ""
                    End If
                    rs.Fields(0).Value = NrPr
                    rs.Update()
                    rs.Close()
                End If

                If NomeColonna Like "NrRes" Then
                    Dim rs As ADODB.Recordset = rrcd1
                    sql = "Select  " & NomeColonna & " from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & " where  idTransazione=" _
                        & DGBustaPaga.Rows(PosDgv1).Cells("idTransazione").Value

                    rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    ' NrRes is saved with no length limit, after the numeric conversion above.
                    rs.Fields(0).Value = Sstring
                    rs.Update()
                    rs.Close()
                End If

                ' An error from the Description, Ref_Nr, NrPr or NrRes write shows its message,
                ' clears Err, puts SalvaValore back into the cell and skips all three refresh
                ' calls.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description)
                    Err.Clear()
                    DGBustaPaga.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
                    SalvaValore = ""
                    Exit Sub
                End If

                ' These three calls run only after a write that raised no error, and always in
                ' this order.
                AggiornaBLines()
                BPNRidimensiona()
                BPNCalcola_balance()
                SalvaValore = ""

            End If

        End If

    End Sub

    Private Sub DGBustaPaga_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGBustaPaga.DataError
        Dim display As String = e.ToString()
        ' With ThrowException set to False, the grid does not raise the exception for a bad cell
        ' value, and the error is dropped without any message.
        e.ThrowException = False
    End Sub

    Private Sub DGBustaPaga_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DGBustaPaga.KeyUp
        ' Any error while resizing rows is ignored.
        On Error Resume Next
        If DGBustaPaga Is Nothing Then Exit Sub

        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DGBustaPaga.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DGBustaPaga.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub

    Private Sub BPNCheck1_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles BPNCheck1.Click
        ' Only Checked sets ScadenziarioYN to True; Unchecked and Indeterminate both give False.
        If BPNCheck1.CheckState = CheckState.Checked Then
            ScadenziarioYN = True
        Else
            ScadenziarioYN = False

        End If
    End Sub

End Class
