' Handles the grid events of the bank and CVS grids. Edits to a DataGrid2 cell are written at once
' to FornitoriPreparaPagamentiManServer through cn.Execute, keyed on the row's IdBanca, and most
' paths then reload through Ridimensiona and RidimensioBanche. SalvaValore is treated as the
' cell's value from before the edit: it is written back when the input is empty, invalid or fails,
' and it is cleared after each handled edit. The PosStart and PosDgv fields record the scroll
' position and the current row before a reload, so the grid can return to the same place.
Imports ADODB

Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    Private Sub Datagrid2_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellEndEdit

        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        ' Every UPDATE below is keyed on IdBanca, so a row with no IdBanca cannot be saved and is
        ' ignored.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value) Then Exit Sub

        ' These are captured before any reload changes the grid's scroll position or current row.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv2 = DataGrid2.CurrentRow.Index

        Dim Colonna As String = DataGrid2.Columns(e.ColumnIndex).Name
        Dim PosColonna As Integer = e.ColumnIndex

        Dim Valore As String = ""
        ' A DBNull cell leaves Valore empty, so clearing a cell counts as empty input and the old
        ' value is put back.
        If Not IsDBNull(DataGrid2.Rows(PosDgv2).Cells(Colonna).Value) Then Valore = DataGrid2.Rows(PosDgv2).Cells(Colonna).Value
        If IsNt(Valore) Then
            DataGrid2.Rows(PosDgv2).Cells(Colonna).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        On Error GoTo ERR_Gestione

        Dim Val As Double


        ' Numeric text in a string-typed column takes the quoted text path instead, so a value
        ' such as 00123 keeps its leading zeros.
        Dim Numerico As Boolean = IsNumeric(Valore) AndAlso DataGrid2.Columns(PosColonna).ValueType IsNot GetType(String)

        If Numerico Then

            ' The conversion reads the text in the current culture, and the invariant ToString
            ' writes it with a dot. For example, under Italian settings 1234,50 becomes 1234.5,
            ' which is a valid SQL literal.
            Val = Valore
            Valore = Val.ToString(System.Globalization.CultureInfo.InvariantCulture)

        End If

        If Numerico Then

            ' Every row of this bank gets the value, not only the edited row. This path returns
            ' without reloading either grid.
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET " & Colonna & "=" & Valore
            sql = sql & vbCrLf & " where  IdBanca=" & DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value

            cn.Execute(sql)


            SalvaValore = ""

            Valore = 0

            Exit Sub

        End If


        If Colonna = "DataPresentazione" Then

            If IsNt(Valore) Then

                DataGrid2.Rows(PosDgv2).Cells(Colonna).Value = SalvaValore

                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

                SalvaValore = ""

                N_riga = 0

                RidimensioBanche()


                Exit Sub

            End If
            Dim dataok As Boolean
            Val_Data = Valore
            ' Formatta_data reports through dataok whether Val_Data is a usable date. If it is
            ' not, the old value is restored and the bank grid is reloaded.
            Formatta_data(Val_Data, dataok)
            If dataok = False Then

                DataGrid2.Rows(PosDgv2).Cells(PosColonna).Value = SalvaValore
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

                SalvaValore = ""

                N_riga = 0
                RidimensioBanche()

                Exit Sub
            End If
            If Colonna = "DataPresentazione" Then
                sql = "Update FornitoriPreparaPagamentiManServer Set "
                sql = sql & vbCrLf & " DataPresentazione = " & StringaData(Val_Data)
                sql = sql & vbCrLf & " where  IdBanca=" & DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
                ' The previous date is also matched, so only this bank's rows that had the old
                ' presentation date move to the new one.
                sql = sql & vbCrLf & " AND  DataPresentazione=" & StringaData(SalvaValore)
                cn.Execute(sql)

            End If
            SalvaValore = ""
            Valore = 0
            N_riga = 0

            RidimensioBanche()
            Exit Sub
        End If

        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.DataPresentazione  "


        ' Single quotes are doubled, so O'Neil is stored from the literal 'O''Neil'. Both grids
        ' are then reloaded.
        If Colonna <> "MioIBAN" Then
            sql = "UPDATE  FornitoriPreparaPagamentiManServer SET " & Colonna & "='" & Replace(Valore, "'", "''") & "'"
            sql = sql & vbCrLf & " where  IdBanca=" & DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
            cn.Execute(sql)

            Ridimensiona()
            RidimensioBanche()
            Exit Sub
        Else
            If Colonna = "MioIBAN" Then

                ' The IBAN is saved as typed; the line breaks are stripped only from the copy that
                ' is checked next.
                sql = "UPDATE  FornitoriPreparaPagamentiManServer SET " & Colonna & "='" & Replace(Valore, "'", "''") & "'"
                sql = sql & vbCrLf & " where  IdBanca=" & DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
                cn.Execute(sql)
                Valore = Replace(Valore, vbCrLf, "")

                ' The IBAN parts are cleared first, then each is set from its P_ value wherever
                ' IsNt is false for that value. The batches of this bank are then updated through
                ' AggiornaDistinte.
                If VerificaIban(Valore) = True Then
                    Dim t As Double = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value

                    MIOCcorrente = ""
                    MioCab = ""
                    MIOAbi = ""
                    MIOCin = ""
                    MIOCcorrente = ""

                    MIOCin = ""
                    If Not IsNt(P_Abi) Then MIOAbi = P_Abi
                    If Not IsNt(P_Cab) Then MioCab = P_Cab
                    If Not IsNt(P_CCorr) Then MIOCcorrente = P_CCorr


                    If Not IsNt(P_Cin) Then MIOCin = P_Cin

                    AggiornaDistinte(t, Valore, MIOAbi, MioCab, MIOCin, MIOCcorrente)
                End If

                Ridimensiona()
                RidimensioBanche()
                Return

            Else
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                PosDgv2 = 0

                PosDgv2 = DataGrid2.CurrentRow.Index
                Valore = ""
                SalvaValore = ""

            End If
        End If


        Exit Sub
' Any error after the handler is armed shows its message and puts the previous value back, without
' reloading.
ERR_Gestione:
        MsgBox(Err.Description)
        DataGrid2.Rows(PosDgv2).Cells(PosColonna).Value = SalvaValore

        SalvaValore = ""

        N_riga = 0


    End Sub


    ''' <summary>
    ''' Loads the double-clicked bank into the detail fields and remembers it in C_BancaFiltra,
    ''' which the Z key uses to choose the bank to issue.
    ''' </summary>
    Private Sub Datagrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv2 = DataGrid2.CurrentRow.Index
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value) Then Exit Sub

        Azzera()
        C_banca = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value
        VisualizzaBanca()
        On Error Resume Next
        C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
        TextBox2.Text = DataGrid2.Rows(PosDgv2).Cells("DataPresentazione").Value
        CalcolaTotali()
        Ridimensiona()
        DCBanca.Focus()

    End Sub

    Private Sub Datagrid2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv2 = DataGrid2.CurrentRow.Index


        ' The template is reset as well, so rows added later also get the 19-pixel height.
        If e.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
            'Filtro banca
            On Error Resume Next

            ' Z first clears emetti on every row, then sets it for the chosen bank only. With no
            ' bank chosen, all rows stay cleared and the grid is not reloaded.
            If e.KeyCode = Keys.Z Then
                sql = "update FornitoriPreparaPagamentiManServer set emetti = 0 "
                EseguiSqlComm(sql)
                If IsNt(C_BancaFiltra) Then Exit Sub
                sql = "update FornitoriPreparaPagamentiManServer set emetti = 1 "
                sql = sql & vbCrLf & "where idBanca =" & C_BancaFiltra
                EseguiSqlComm(sql)

                On Error Resume Next
                Ridimensiona()
            End If
            ' X clears emetti on every row, whatever bank is chosen.
            If e.KeyCode = Keys.X Then
                sql = "update FornitoriPreparaPagamentiManServer set emetti = 0 "
                EseguiSqlComm(sql)
                Ridimensiona()
                On Error Resume Next
            End If

        End If
    End Sub

    Private Sub DataGridCVS_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridCVS.DoubleClick
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        If IsNt(DataGridCVS.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGridCVS.FirstDisplayedScrollingRowIndex

        PosDgv1 = DataGridCVS.CurrentRow.Index
        If IsNt(DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdNum").Value) Then Exit Sub

        ' The row's IdNum and batch number are stored before VisualizzaDGridRow shows that row.
        N_riga = DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdNum").Value
        C_numerodistinta = DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("NumeroDistinta").Value

        VisualizzaDGridRow()


        DCBanca.Focus()


    End Sub
    Private Sub DataGridCVS_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCVS.CellClick

        On Error Resume Next
        If DataGridCVS Is Nothing Then Exit Sub
        If IsNt(DataGridCVS.Rows.Count) Then Exit Sub

        ' A click on the row header gives column index -1, which is ignored.
        If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then Exit Sub


        Dim Colonna As String = DataGridCVS.Columns(e.ColumnIndex).Name


        ' The listed columns enter edit mode on the first click, with their text selected. Other
        ' columns keep the grid's usual way into editing.
        If Colonna = "NumCVS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "BancaCVS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "TipoDocS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "CausCVS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "ImpScaricoCVS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "IndDechiarazione" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "TipoResa" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "SpeseCif" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "PaeseBen" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "DataDocCVS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "TipoDocS" Then
            DataGridCVS.BeginEdit(True)
        ElseIf Colonna = "DataDogana" Then
            DataGridCVS.BeginEdit(True)
        End If

    End Sub

    Private Sub DataGridCVS_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridCVS.DataError

        Dim s As String = e.ToString

        ' Values the grid cannot convert or format do not raise, and no error dialog is shown.
        e.ThrowException = False
    End Sub

    Private Sub DataGridCVS_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridCVS.CellBeginEdit

        PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex
        PosDgvCvs = 0
        PosDgvCvs = DataGridCVS.CurrentRow.Index

        PosStartCvs = DataGridCVS.FirstDisplayedScrollingRowIndex

        PosDgvCvs = DataGridCVS.CurrentRow.Index


        ' When IdNum is empty the handler stops before SalvaValore is set, so SalvaValore keeps
        ' whatever it held before.
        If IsNt(DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdNum").Value) Then Exit Sub

        N_riga = DataGridCVS.Rows(DataGridCVS.CurrentRow.Index).Cells("IdNum").Value
        Dim Colonna As String = DataGridCVS.Columns(e.ColumnIndex).Name

        On Error Resume Next

        ' The cell's value before editing is stored, so a later handler can put it back.
        SalvaValore = DataGridCVS.Rows(PosDgvCvs).Cells(Colonna).Value

    End Sub

End Class
