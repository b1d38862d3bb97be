' Saves edits and handles clicks on two payment-preparation grids of a form. Changes are written
' straight to FornitoriPreparaPagamentiManServer and, for bank details, to BancheSedi over the
' shared ADODB connection cn. DataGrid1 rows are keyed by IdNum and grouped by IdContoF, so an
' edited value goes either to the single row or to every row of the same account and its
' BancheSedi record. DataGrid2 rows are keyed by IdBanca: a click either puts a cell into edit
' mode or sets Emetti for every row of that bank and presentation date. Both handlers share the
' SalvaValore field and call Ridimensiona, and mostly RidimensioBanche too, after writing.
Imports ADODB
Imports System
Imports System.Data.SqlClient
Partial Friend Class PagamentiEmissione4
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when editing of a DataGrid1 cell ends and saves the cell's new text. An empty value
    ''' writes nothing and puts SalvaValore back into the cell.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idnum").Value) Then Exit Sub
        ' The current row and scroll position are kept in form fields, and N_riga holds the row's
        ' IdNum for the WHERE clauses below.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        N_riga = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idnum").Value)

        Dim C As String
        Dim ColonnaIndex As Integer

        C = DataGrid1.Columns(e.ColumnIndex).Name
        ColonnaIndex = e.ColumnIndex
        If IsNt(C) Then Exit Sub

        ' An edit in the Emetti column saves nothing here and only clears SalvaValore.
        If C = "Emetti" Then
            SalvaValore = ""
            Exit Sub
        End If
        Dim Vecchio As String
        Vecchio = ""
        If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(C).Value) = False Then Vecchio = DataGrid1.Rows(PosDgv1).Cells(C).Value

        If IsNt(Vecchio) Then
            DataGrid1.Rows(PosDgv1).Cells(C).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        ' From here on, any runtime error jumps to errore, which shows the message, closes rrcd1
        ' if it is open and restores the cell.
        On Error GoTo errore
        Dim NumeroV As Double
        ' Testuale marks bank and address columns whose text must be kept as typed. Both "CAB" and
        ' "Cab" are listed, and the second spelling is the one the later UPDATE lists use.
        Dim Testuale As Boolean = (C = "Intestatario" Or C = "Sportello" Or C = "Indirizzo" Or C = "Città" Or C = "StatoOProvincia" Or C = "CAP" _
                Or C = "Stato" Or C = "Iban" Or C = "ABI" Or C = "CAB" Or C = "Cab" Or C = "CCorrente" Or C = "Cin" Or C = "SWIFT" Or C = "Banca")
        ' Numeric text of other columns is rewritten through a Double, so "007" is stored as "7".
        If IsNumeric(Vecchio) And Not Testuale Then
            NumeroV = CDbl(Vecchio)
            Vecchio = NumeroV
        End If

        ' Numeric values of other columns only update the one IdNum row and then exit; bank-detail
        ' columns are kept as text and go on to BancheSedi and the other rows of the same account.
        If IsNumeric(Vecchio) And Not Testuale Then
            ' Numeric path: a keyset recordset with a pessimistic lock is opened on column C of
            ' the IdNum row alone. For example, typing 0100 in a non-text column stores 100 in
            ' that one row and nothing else.
            Dim rs As Recordset
            rs = rrcd1
            sql = "Select  " + C + " from FornitoriPreparaPagamentiManServer"
            sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
            rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rs.Fields(0).Value = Vecchio
            rs.Update()
            rs.Close()
            SalvaValore = ""
            Vecchio = 0
            Exit Sub
        Else
            ' Text path, which also takes numeric text typed in a Testuale column such as ABI.
            Dim rsc2 As Recordset
            rsc2 = rrcd1
            ' Intestatario is stored in the Nomesocietà column of the row. Every other column is
            ' written to the column of the same name.
            If C = "Intestatario" Then
                sql = "Select Nomesocietà from FornitoriPreparaPagamentiManServer"
                sql = sql + vbCrLf + "where IdNum = " & N_riga
                rsc2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rsc2.Fields(0).Value = Vecchio
                rsc2.Update()
                rsc2.Close()
            Else
                sql = "Select  " + C + " from FornitoriPreparaPagamentiManServer"
                sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
                rsc2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rsc2.Fields(0).Value = Vecchio
                rsc2.Update()
                rsc2.Close()
            End If
            rsc2 = Nothing

            ' For Iban, VerificaIban decides whether the row's Cin, ABI, Cab and CCorrente are
            ' overwritten from P_Cin, P_Abi, P_Cab and P_CCorr. Cin is always set in that case,
            ' the other three only when IsNt does not report them empty, and the CCorr text box
            ' also shows P_CCorr.
            If C = "Iban" Then
                Dim RsIb As Recordset
                RsIb = rrcd1
                sql = "Select  " + C + " from FornitoriPreparaPagamentiManServer"
                sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
                RsIb.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                RsIb.Fields(0).Value = Vecchio
                RsIb.Update()
                RsIb.Close()
                RsIb = Nothing
                If VerificaIban(Vecchio) Then
                    CCorr.Text = P_CCorr
                    Dim RsT As Recordset
                    RsT = rrcd1
                    sql = "Select  * from FornitoriPreparaPagamentiManServer"
                    sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
                    RsT.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    RsT.Fields("Cin").Value = P_Cin
                    If IsNt(P_Abi) = False Then RsT.Fields("ABI").Value = P_Abi
                    If IsNt(P_Cab) = False Then RsT.Fields("Cab").Value = P_Cab
                    If IsNt(P_CCorr) = False Then RsT.Fields("CCorrente").Value = P_CCorr
                    RsT.Update()
                    RsT.Close()
                    RsT = Nothing
                End If
            End If

            ' Single quotes are doubled so the value fits inside a SQL literal: L'Aquila becomes
            ' 'L''Aquila'.
            Dim VecchioSql As String = Replace(Vecchio, "'", "''")
            ' These columns are written again with an UPDATE keyed by IdNum. Stato, Iban and Banca
            ' are not in this list.
            If C = "Intestatario" Or C = "Sportello" Or C = "Indirizzo" Or C = "Città" Or C = "StatoOProvincia" Or C = "CAP" Or C = "ABI" _
                    Or C = "Cab" Or C = "CCorrente" Or C = "Cin" Or C = "SWIFT" Then
                On Error GoTo errore
                sql = "UPDATE FornitoriPreparaPagamentiManServer SET " + C + " ='" & VecchioSql & "'"
                sql = sql + vbCrLf + "where IdNum = " & N_riga
                cn.Execute(sql)
            End If
            ' Intestatario goes to the BancheSedi record whose IdConto equals the row's IdContoF,
            ' and to every grid row sharing that IdContoF.
            If C = "Intestatario" Then
                sql = "UPDATE BancheSedi SET " + C + " ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdConto=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
                sql = "UPDATE FornitoriPreparaPagamentiManServer SET " + C + " ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdContoF=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
            End If
            ' BancheSedi spells this column Citta, without the accent.
            If C = "Città" Then
                sql = "UPDATE BancheSedi SET Citta ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdConto=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
                sql = "UPDATE FornitoriPreparaPagamentiManServer SET " + C + " ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdContoF=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
            End If
            ' These columns have the same name in both tables and are copied to the account record
            ' and to all of its rows.
            If C = "Stato" Or C = "Iban" Or C = "ABI" Or C = "CAB" Or C = "Cab" Or C = "CCorrente" Or C = "Cin" Or C = "SWIFT" Then
                sql = "UPDATE BancheSedi SET " + C + " ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdConto=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
                sql = "UPDATE FornitoriPreparaPagamentiManServer SET " + C + " ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdContoF=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
            End If
            ' Banca is stored in BancheSedi as NomeConto.
            If C = "Banca" Then
                sql = "UPDATE FornitoriPreparaPagamentiManServer SET " + C + " ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdContoF=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
                sql = "UPDATE BancheSedi SET NomeConto ='" & VecchioSql & "'"
                sql = sql & vbCrLf & " where  IdConto=" & DataGrid1.Rows(PosDgv1).Cells("IdContoF").Value
                cn.Execute(sql)
            End If

            ' Positions are read again just before Ridimensiona and RidimensioBanche run.
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            Vecchio = ""
            SalvaValore = ""
            Ridimensiona()
            RidimensioBanche()
        End If
        Exit Sub


errore:
        MsgBox(Err.Description)
        ' CancelUpdate runs only while an edit is pending, and Close only while rrcd1 is open.
        ' This leaves rrcd1 closed for the next handler that reopens it.
        If rrcd1 IsNot Nothing AndAlso (rrcd1.State And ObjectStateEnum.adStateOpen) <> 0 Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ' ColonnaIndex addresses the edited cell, which gets back the value from SalvaValore.
        DataGrid1.Rows(PosDgv1).Cells(ColonnaIndex).Value = SalvaValore
        SalvaValore = ""
        N_riga = 0
    End Sub
    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the exception for a cell value
    ''' it cannot format or parse.
    ''' </summary>
    Private Sub DataGrid2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError

        Dim S As String
        S = e.ToString
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Runs on a DataGrid2 click, sets C_BancaFiltra to the clicked row's IdBanca, and either opens
    ''' the cell for editing or updates Emetti.
    ''' </summary>
    Private Sub DataGrid2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellClick

        ' Resume Next makes errors in this handler continue at the next statement, so a failing
        ' step does not stop the rest.
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value) Then Exit Sub

        ' C_BancaFiltra is cleared and Azzera is called on every click. Only clicks on a real
        ' column set C_BancaFiltra again.
        C_BancaFiltra = 0
        Azzera()
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        ' A header click, with ColumnIndex -1, stops here and keeps C_BancaFiltra at 0.
        If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        Dim C As String
        Dim ColonnaIndex As Integer
        C = DataGrid2.Columns(e.ColumnIndex).Name
        ColonnaIndex = e.ColumnIndex
        Dim Vecchio As String
        Vecchio = ""
        ' SalvaValore keeps the clicked cell's value as it was before any editing.
        SalvaValore = DataGrid2.Rows(PosDgv2).Cells(C).Value
        Me.Cursor = Cursors.Default

        If C = "CodiceSia" Then
            DataGrid2.BeginEdit(True)
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value

        ElseIf C = "DataPresentazione" Then
            ' A DataPresentazione cell opens for editing only when Val_Data is still a date after
            ' Formatta_data. Otherwise the handler exits with C_BancaFiltra at 0.
            Val_Data = DataGrid2.Rows(PosDgv2).Cells("DataPresentazione").Value
            Formatta_data(Val_Data, Valida)
            If IsDate(Val_Data) = False Then Exit Sub
            DataGrid2.BeginEdit(True)
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
        ElseIf C = "MioIBAN" Then
            DataGrid2.BeginEdit(True)
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
        ElseIf C = "MIOSWIFT" Then
            DataGrid2.BeginEdit(True)
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
        ElseIf C = "MioCCorrente" Then
            DataGrid2.BeginEdit(True)
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
        ElseIf C = "Emetti" Then
            On Error Resume Next
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
            Dim Valo As Integer
            ' Valo is the checkbox state reported by ControllaCheckCell, and a negative result is
            ' stored as 1.
            Valo = CaricaValoriControlli.ControllaCheckCell(DataGrid2, e.ColumnIndex)
            If Valo < 0 Then Valo = 1
            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv2 = DataGrid2.CurrentRow.Index

            ' Emetti is set on every row with the same IdBanca and DataPresentazione, with the
            ' date passed through StringaData.
            sql = "update FornitoriPreparaPagamentiManServer set Emetti= " & Valo
            sql = sql & vbCrLf & " where  IdBanca=" & DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
            sql = sql & vbCrLf & "" & " AND  DataPresentazione=" & StringaData(DataGrid2.Rows(PosDgv2).Cells("DataPresentazione").Value)

            ' Err is cleared first, so after Execute, Err.Number reflects only this statement.
            Err.Clear()
            cn.Execute(sql)
            If Err.Number <> 0 Then MsgBox(Err.Description)
            Ridimensiona()
            RidimensioBanche()
        Else
            ' Any other column only records the bank and calls Ridimensiona, without
            ' RidimensioBanche.
            On Error Resume Next
            C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
            Ridimensiona()

        End If
    End Sub

End Class
