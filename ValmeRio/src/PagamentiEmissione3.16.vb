' Saves a cell edit in the supplier grid DataGrid3 back to the database. The edited column's name
' picks the branch. The status column only hides itself. The invoice date is checked and written
' to FornitoriPreparaPagamentiManServer. Bank, address and tax fields are copied to that table, to
' FornitoriEmettiPagamenti rows not yet presented, and to Contatti. Form fields tie it to the rest
' of the class: SalvaValore is the text put back when an edit is rejected or fails, and the
' handler saves nothing while IsNt flags C_ContattoAnagr.
Imports ADODB
Imports System.Math

Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    Private Sub DataGrid3_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid3.CellEndEdit
        Dim Chiave As String
        Dim ColIndex As Integer
        Dim Valore As String
        Dim ImportoValue As Double
        Dim DataOK As Boolean
        If DataGrid3 Is Nothing Then
            Exit Sub
        End If
        ' The handler leaves early when IsNt flags the row count or the current row's IdFornitore,
        ' because every update below picks its row by that id.
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        If IsNt(DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("IdFornitore").Value) Then Exit Sub

        ' The scroll offset and current row are kept in form fields and read again before the
        ' later exits, so they match the grid after the edit.
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index

        Chiave = DataGrid3.Columns(e.ColumnIndex).Name
        ColIndex = e.ColumnIndex
        ' Editing the status column saves nothing. It resets C_Stato, hides the column and resizes
        ' the grid through RidimensionaAnagr.
        If Chiave = "CStato" Then
            C_Stato = 0
            DataGrid3.Columns("CStato").Visible = False
            RidimensionaAnagr()
            SalvaValore = ""
            Exit Sub
        End If

        ' With no contact selected in C_ContattoAnagr the edit is undone by putting SalvaValore
        ' back into the cell.
        If IsNt(C_ContattoAnagr) Then
            DataGrid3.Rows(PosDgv3).Cells(Chiave).Value = SalvaValore
            Exit Sub
        End If
        If IsNt(Chiave) Then Exit Sub
        Valore = ""
        If IsDBNull(DataGrid3.Rows(PosDgv3).Cells(Chiave).Value) = False Then
            Valore = DataGrid3.Rows(PosDgv3).Cells(Chiave).Value
        End If
        ' An emptied cell is treated as a cancel: the old text returns and nothing is written.
        If IsNt(Valore) Then
            DataGrid3.Rows(PosDgv3).Cells(Chiave).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        Else
            ' The error trap is armed only once a non-empty value is known. Exceptions raised
            ' earlier in the handler are not caught here.
            On Error GoTo CreaErr
        End If
        ' Numeric text outside the code columns goes through a Double and back with the current
        ' culture, so "0012" is stored as "12". Code columns (ColonnaAnagrafica) keep the text as typed.
        If IsNumeric(Valore) And Not ColonnaAnagrafica(Chiave) Then
            ImportoValue = Valore
            Valore = ImportoValue
        End If

        ' The invoice date has its own path. Formatta_data reports through DataOK whether Val_Data
        ' is acceptable, and a rejected date restores the old text by column index.
        If Chiave = "DataFattura" Then
            If IsDBNull(DataGrid3.Rows(PosDgv3).Cells(Chiave).Value) Then
                DataGrid3.Rows(PosDgv3).Cells(Chiave).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            If IsNt(Valore) Then
                DataGrid3.Rows(PosDgv3).Cells(Chiave).Value = SalvaValore
                PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
                PosDgv3 = 0
                PosDgv3 = DataGrid3.CurrentRow.Index
                SalvaValore = ""
                C_ContattoAnagr = 0
                Exit Sub
            End If
            Val_Data = Valore
            Formatta_data(Val_Data, DataOK)
            If DataOK = False Then
                DataGrid3.Rows(PosDgv3).Cells(ColIndex).Value = SalvaValore
                PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
                PosDgv3 = 0
                PosDgv3 = DataGrid3.CurrentRow.Index
                SalvaValore = ""
                C_ContattoAnagr = 0
                Exit Sub
            End If
            If Chiave = "DataFattura" Then
                sql = "Update FornitoriPreparaPagamentiManServer Set "
                ' The date is built into the statement text through StringaData. The row is chosen
                ' by C_ContattoAnagr rather than by the grid's IdFornitore cell.
                sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
                sql = sql & vbCrLf & "where IdFornitore = " & C_ContattoAnagr
                cn.Execute(sql)
            End If
            SalvaValore = ""
            Valore = 0
            C_ContattoAnagr = 0
            Exit Sub
        End If

        ' Only the supplier name goes to FornitoriPreparaPagamentiManServer here. The block
        ' further down repeats the write and copies it to the other two tables.
        If Chiave = "Creditore" Then
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET Nomesocietà = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)
        End If
        If Chiave = "Iban" Then
            ' The value is saved only when VerificaIban returns True. Each of IBAN, P_Cin, P_Abi,
            ' P_Cab and P_CCorr that IsNt does not flag is then written to its own column.
            If VerificaIban(Valore) = True Then
                If IsNt(IBAN) = False Then
                    sql = "UPDATE  FornitoriPreparaPagamentiManServer SET Iban = ?"
                    sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
                    EseguiAggiornamento(sql, Valore)
                End If
                If IsNt(P_Cin) = False Then
                    sql = "UPDATE  FornitoriPreparaPagamentiManServer SET Cin = ?"
                    sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
                    EseguiAggiornamento(sql, P_Cin)
                End If
                If IsNt(P_Abi) = False Then
                    sql = "UPDATE  FornitoriPreparaPagamentiManServer SET ABI = ?"
                    sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
                    EseguiAggiornamento(sql, P_Abi)
                End If
                If IsNt(P_Cab) = False Then
                    sql = "UPDATE  FornitoriPreparaPagamentiManServer SET Cab = ?"
                    sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
                    EseguiAggiornamento(sql, P_Cab)
                End If
                If IsNt(P_CCorr) = False Then
                    sql = "UPDATE  FornitoriPreparaPagamentiManServer SET CCorrente = ?"
                    sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
                    EseguiAggiornamento(sql, P_CCorr)
                End If
            End If
        End If

        ' The column name is joined into the SQL text straight from Chiave, which this test limits
        ' to the listed names. The new value always travels as a parameter.
        If Chiave = "Intestatario" _
         Or Chiave = "Sportello" _
         Or Chiave = "Indirizzo" _
         Or Chiave = "Città" _
         Or Chiave = "StatoOProvincia" _
         Or Chiave = "CAP" Or Chiave = "ABI" _
         Or Chiave = "Cab" Or Chiave = "CCorrente" Or Chiave = "Cin" Or Chiave = "SWIFT" _
         Or Chiave = "Codicefiscale" Or Chiave = "PartitaIva" Then
            On Error GoTo CreaErr
            sql = "UPDATE FornitoriPreparaPagamentiManServer SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)

            sql = "UPDATE FornitoriEmettiPagamenti SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            ' NOT (Presentata=1) is not true when Presentata is NULL or 1. Such rows keep their
            ' old data, and only rows with another non-null Presentata value are changed.
            sql = sql & vbCrLf & " And not Presentata=1"
            EseguiAggiornamento(sql, Valore)

            sql = "UPDATE Contatti SET " & Chiave & " = ?"
            ' Contatti is matched on IdContatto, using the same IdFornitore value from the grid.
            sql = sql & vbCrLf & " where  IdContatto=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)

            SalvaValore = ""
            Valore = 0
        End If

        If Chiave = "Creditore" Then
            ' Chiave is renamed so that the column name in each statement is NomeSocietà rather
            ' than the grid's column name.
            Chiave = "NomeSocietà"
            sql = "UPDATE FornitoriPreparaPagamentiManServer SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)

            sql = "UPDATE FornitoriEmettiPagamenti SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            sql = sql & vbCrLf & " And not Presentata=1"
            EseguiAggiornamento(sql, Valore)

            sql = "UPDATE Contatti SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdContatto=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)
        End If

        ' Banca follows the same three-table pattern as the fields above.
        If Chiave = "Banca" Then
            sql = "UPDATE FornitoriPreparaPagamentiManServer SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)

            sql = "UPDATE FornitoriEmettiPagamenti SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            sql = sql & vbCrLf & " And not Presentata=1"
            EseguiAggiornamento(sql, Valore)

            sql = "UPDATE Contatti SET " & Chiave & " = ?"
            sql = sql & vbCrLf & " where  IdContatto=" & DataGrid3.Rows(PosDgv3).Cells("IdFornitore").Value
            EseguiAggiornamento(sql, Valore)
        End If
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        Valore = ""
        SalvaValore = ""
        RidimensionaAnagr()
        Exit Sub

' Any trapped error is shown to the user, and the old text is restored by column index. There is
' no Resume, so the handler ends here with SalvaValore and C_ContattoAnagr cleared.
CreaErr:
        MsgBox(Err.Description)
        DataGrid3.Rows(PosDgv3).Cells(ColIndex).Value = SalvaValore
        SalvaValore = ""
        C_ContattoAnagr = 0
    End Sub

    ''' <summary>
    ''' Runs one statement holding a single "?" placeholder and binds Dato to it as a wide-string
    ''' input parameter.
    ''' </summary>
    Private Sub EseguiAggiornamento(ByVal Testo As String, ByVal Dato As String)
        Dim Cmd As New ADODB.Command
        Cmd.ActiveConnection = cn
        Cmd.CommandText = Testo
        Cmd.CommandType = CommandTypeEnum.adCmdText
        ' The parameter size is the text length but never below 1, because ADO wants a positive
        ' size for variable-length types. For example, "Rossi" gets size 5 and an empty string
        ' gets size 1.
        Cmd.Parameters.Append(Cmd.CreateParameter("Dato", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Max(1, Len(Dato)), Dato))
        Cmd.Execute()
    End Sub

End Class
