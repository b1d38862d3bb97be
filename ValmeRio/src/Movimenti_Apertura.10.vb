' Event handlers for a form that manages the selection of opening entries across two grids, each
' backed by a per-workstation temp table. TempAperture plus NomePc holds entries keyed by
' IdTransazione, and TempSaldiAperture plus NomePc holds balances keyed by id; the two are joined
' on IdTransazione = id. A click in either grid writes the Seleziona flag to its own table and
' then copies it to the other with a correlated subquery update, so both grids always show the
' same selection. After each change Calcola_totali recalculates and a resize routine redraws,
' while Button3 passes the resulting selection to PuliziaApertureSuperflueBis. The handlers share
' the connection cn, the sql text, NomePc, the C_ filter values and the saved grid positions.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks that at least one entry is flagged, then calls PuliziaApertureSuperflueBis with the
    ''' year id and Frm = True, and recounts rows with ContaRighe.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim Frm As Boolean = True


        ' With Option Strict Off the text converts to Double implicitly; the handler stops
        ' whenever IsNothing.IsNt(k) returns false.
        Dim k As Double = S_EuroSel.Text
        If Not IsNothing.IsNt(k) Then Exit Sub

        ' Balance flags take priority here: each entry gets the Seleziona of the balance row whose
        ' id equals its IdTransazione, so choices made in DataGridSaldi reach TempAperture before
        ' the check below.
        sql = "update TempAperture" & NomePc & " set   Seleziona = (SELECT Seleziona From TempSaldiAperture" & NomePc
        sql = sql & vbCrLf & " where  id=TempAperture" & NomePc & ".IdTransazione)"
        cn.Execute(sql)


        sql = "Select IdConto   "
        sql = sql & vbCrLf & "FROM TempAperture" & NomePc & "  WHERE Seleziona=1"
        Dim rs As ADODB.Recordset
        rs = rrcd0
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' An empty result means no entry is flagged, so the cleanup is skipped; the recordset is
        ' closed on both branches.
        If rs.EOF = False Then
            rs.Close()
        Else
            rs.Close()
            Exit Sub
        End If

        Call PuliziaApertureSuperflueBis(Id_DataEsercizio, Frm)

        ContaRighe()


        Dim RsSaldo As ADODB.Recordset
        Dim insapertura As Boolean

    End Sub


    ''' <summary>
    ''' Swallows every grid data error so the grid keeps working; the error text is only read into a
    ''' local variable and is not shown.
    ''' </summary>
    Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        ' Errors

        Dim messaggioerror As String

        messaggioerror = e.ToString

        ' Ignore the error and continue.
        e.ThrowException = False

    End Sub


    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick


        ' The check lowercases NomeContabilità, so letter case doesn't matter; in any other mode
        ' the user sees a warning and nothing changes.
        If Not VB.LCase(NomeContabilità) = "partitadoppia" Then
            MsgBox(S_WarnNonCorrTempPD)
            Exit Sub
        End If

        On Error Resume Next

        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' PosDgv1 is reset first so that, if CurrentRow is Nothing and the next line fails under
        ' On Error Resume Next, the saved index is 0 rather than a value left from an earlier
        ' click.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Sets the C_Conto account filter to the row's idConto; the Z branch of
        ' DataGridSaldi_KeyUp reads that filter.
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idConto").Value


    End Sub


    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub

    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Dim colname As String = DataGrid1.Columns(e.ColumnIndex).Name


        ' Only clicks in the column named Seleziona, in any letter case, do anything.
        Select Case VB.LCase(colname)

            Case "seleziona"

                Dim Stato As Integer

                Stato = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                ' A negative state from ControllaCheckCell is stored as 1.
                If Stato < 0 Then Stato = 1


                ' Writes the flag to the entry row matching the clicked row's idtransazione, with
                ' the value concatenated straight into the SQL text.
                sql = "update TempAperture" & NomePc & " set   Seleziona = " & Stato
                sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idtransazione").Value
                cn.Execute(sql)

                ' Only the next update is covered by EleErr; errors before it and after the
                ' following On Error line are skipped silently.
                On Error GoTo EleErr
                ' Copies the flag the other way: each balance row takes the flag of the entry
                ' whose IdTransazione equals its id, so DataGridSaldi matches DataGrid1.
                sql = "update TempSaldiAperture" & NomePc & " set   Seleziona = (SELECT Seleziona From TempAperture" & NomePc
                sql = sql & vbCrLf & " where IdTransazione =TempSaldiAperture" & NomePc & ".id)"
                cn.Execute(sql)


                On Error Resume Next
                Calcola_totali()

                Ridimensiona()

        End Select
        ' Keeps normal flow from falling into the error handler below.
        Exit Sub

' Shows the error, saves the failing sql through SalvaInTxtComando, then resumes at the statement
' after the one that failed.
EleErr:

        MsgBox(Err.Description)

        SalvaInTxtComando(sql)

        Resume Next

    End Sub

    Private Sub DataGridSaldi_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridSaldi.DataError

        ' Errors

        Dim messaggioerror As String

        messaggioerror = e.ToString

        ' Ignore the error and continue.
        e.ThrowException = False

    End Sub


    ''' <summary>
    ''' Mirrors the DataGrid1 click handler but starts from the balances table, and saves its
    ''' position in PosStartS and PosDgvS instead.
    ''' </summary>
    Private Sub DataGridSaldi_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridSaldi.CellMouseClick

        On Error Resume Next
        If DataGridSaldi Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridSaldi.Rows.Count) Then Exit Sub

        Dim colname As String = DataGridSaldi.Columns(e.ColumnIndex).Name

        Select Case VB.LCase(colname)

            Case "seleziona"

                Dim Stato As Integer

                Stato = ControllaCheckCell(DataGridSaldi, e.ColumnIndex)

                PosStartS = DataGridSaldi.FirstDisplayedScrollingRowIndex
                PosDgvS = DataGridSaldi.CurrentRow.Index
                If Stato < 0 Then Stato = 1

                ' Writes the flag to the balance row by id, then copies it to every entry whose
                ' IdTransazione matches, so the entries follow the balances.
                sql = "update TempSaldiAperture" & NomePc & " set   Seleziona = " & Stato
                sql = sql & vbCrLf & " where  id=" & DataGridSaldi.Rows(DataGridSaldi.CurrentRow.Index).Cells.Item("id").Value
                cn.Execute(sql)

                sql = "update TempAperture" & NomePc & " set   Seleziona = (SELECT Seleziona From TempSaldiAperture" & NomePc
                sql = sql & vbCrLf & " where  id=TempAperture" & NomePc & ".IdTransazione)"
                cn.Execute(sql)

                On Error Resume Next
                Calcola_totali()

                RidimensionaSaldi()

        End Select



    End Sub


    ''' <summary>
    ''' Key handling for the balances grid: '[' shows help, X clears every flag, and Z flags the
    ''' balance rows that match the active filters; every path that does not return early ends by
    ''' syncing the flags to the entries.
    ''' </summary>
    Private Sub DataGridSaldi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridSaldi.KeyUp

        On Error GoTo EleSaldiErr

        If DataGridSaldi Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridSaldi.Rows.Count) Then Exit Sub
        PosStartS = DataGridSaldi.FirstDisplayedScrollingRowIndex
        PosDgvS = DataGridSaldi.CurrentRow.Index

        ' The '[' key only shows the help text for X and Z and returns before anything is changed.
        If eventArgs.KeyCode = Keys.OemOpenBrackets Then
            MsgBox(S_InfoCtrlX_UnFlagAll() & vbCrLf & S_InfoCtrlZ_FlagtAll() & vbCrLf)
            Exit Sub
        End If

        ' After confirmation, X clears every balance flag and empties TABApertureDaCancellare.
        ' There is no Exit Sub here, so flow continues into the filter guard and the sync below.
        If eventArgs.KeyCode = Keys.X Then

            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            sql = "update TempSaldiAperture" & NomePc & "  set Seleziona=0"
            cn.Execute(sql)
            sql = "DELETE FROM TABApertureDaCancellare" & NomePc
            cn.Execute(sql)
        End If


        ' Guard: with no C_ filter set and CheckBox1 to CheckBox4 all unchecked, the method stops.
        ' It runs for any key that gets this far, not only Z. CheckBox5 on its own does not count
        ' as a filter.
        If IsNothing.IsNt(C_Valuta) And IsNothing.IsNt(C_SedeAmm) And IsNothing.IsNt(C_Conto) And
            IsNothing.IsNt(C_Contatto) And IsNothing.IsNt(C_progetto) And
            IsNothing.IsNt(C_SedeComp) And CheckBox1.Checked = False And CheckBox2.Checked = False And
            CheckBox3.Checked = False And CheckBox4.Checked = False Then
            MsgBox("Applica i filtri, non puoi cancellare tutte le scritture di apertura")
            Exit Sub
        End If

        ' Z first clears every flag, then sets Seleziona = 1 only on the rows matched by the WHERE
        ' clause built below.
        If eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            sql = "update TempSaldiAperture" & NomePc & "  set Seleziona=0"
            cn.Execute(sql)
            sql = "update TempSaldiAperture" & NomePc & "  set Seleziona=1"

            ' Each block uses InStr to see whether "where" is already in the text: the first
            ' condition is joined with where, and each later one with and.
            If CheckBox1.Checked Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                ' CheckBox1 selects rows with a zero total balance and no contact, leaving out the
                ' accounts returned by the F_Conto functions and Id_ContoIntroiti.
                sql = sql & vbCrLf & "  (SaldoTot = 0 AND IDContatto=0 )"
                sql = sql & vbCrLf & " and NOT ("
                sql = sql & vbCrLf & "       IdConto =  " & F_ContoInvii()

                sql = sql & vbCrLf & "      OR IdConto =  " & F_ContoTransfersDaLoco()

                sql = sql & vbCrLf & "      OR IdConto =  " & F_ContoTransfers()

                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoPrestitiAProgetti()

                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoInviiDaloco()
                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & "       OR IdConto =  " & Id_ContoIntroiti()


                sql = sql & vbCrLf & "      ) "
            End If

            If CheckBox2.Checked Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                ' CheckBox2 requires the currency, project and cost-centre balances all to be
                ' zero; CheckBox3 checks only the project balance.
                sql = sql & vbCrLf & "  (SaldoVal = 0) AND (SaldoProg = 0) AND (SaldoSedeC = 0)"
            End If

            If CheckBox3.Checked Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & "  (SaldoProg = 0)"
            End If

            If CheckBox4.Checked Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                ' CheckBox4 is like CheckBox1 but applies to rows that have a contact (IDContatto
                ' > 0).
                sql = sql & vbCrLf & " (SaldoTot = 0 AND IDContatto>0)"
                sql = sql & vbCrLf & " and NOT ("
                sql = sql & vbCrLf & "      IdConto =  " & F_ContoInvii()

                sql = sql & vbCrLf & "      OR IdConto =  " & F_ContoTransfersDaLoco()

                sql = sql & vbCrLf & "      OR IdConto =  " & F_ContoTransfers()

                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoPrestitiAProgetti()

                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoInviiDaloco()
                sql = sql & vbCrLf & "       OR IdConto =  " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & "       OR IdConto =  " & Id_ContoIntroiti()

                sql = sql & vbCrLf & "      ) "
            End If

            If CheckBox5.Checked Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                ' CheckBox5 is the opposite case: a zero Saldo on exactly those special accounts.
                sql = sql & vbCrLf & " (Saldo = 0 )"
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & "      IDConto =  " & F_ContoInvii()

                sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfersDaLoco()

                sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfers()

                sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoPrestitiAProgetti()

                sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiDaloco()
                sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & "       OR IDConto =  " & Id_ContoIntroiti()

                sql = sql & vbCrLf & "      ) "
            End If



            ' Each C_ filter for which IsNothing.IsNt returns false adds an equality test on its
            ' column.
            If Not IsNothing.IsNt(C_Conto) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                sql = sql & vbCrLf & " idconto = " & C_Conto
            End If

            If Not IsNothing.IsNt(C_Contatto) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                sql = sql & vbCrLf & " idcontatto = " & C_Contatto
            End If

            If Not IsNothing.IsNt(C_progetto) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_progetto & " )"


            End If

            If Not IsNothing.IsNt(C_SedeComp) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                sql = sql & vbCrLf & " (idsedecompetenza = " & C_SedeComp & " )"


            End If

            If Not IsNothing.IsNt(C_SedeAmm) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                sql = sql & vbCrLf & "  (idsedeamm = " & C_SedeAmm & ") "
            End If

            If Not IsNothing.IsNt(C_Valuta) Then
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                sql = sql & vbCrLf & "  (idValuta = " & C_Valuta & ") "
            End If

            ' The guard makes sure a WHERE clause already exists, so this AND is always valid. For
            ' example, with CheckBox2 and C_Conto = 12 the statement ends in "where (SaldoVal = 0)
            ' AND (SaldoProg = 0) AND (SaldoSedeC = 0) and idconto = 12 AND NOT (idconto = "
            ' followed by the opening account id.
            sql = sql & vbCrLf & "  AND NOT ( idconto = " & Id_contoApertura() & ")"

            cn.Execute(sql)


        End If


        ' The balance flags are copied onto the entries first; when no entry row then has
        ' Seleziona=0, every flag is cleared and the method stops, so the user cannot remove all
        ' opening entries.
        sql = "update TempAperture" & NomePc & " set   Seleziona = (SELECT Seleziona From TempSaldiAperture" & NomePc
        sql = sql & vbCrLf & " where  id=TempAperture" & NomePc & ".IdTransazione)"
        cn.Execute(sql)

        sql = "Select IdConto   "
        sql = sql & vbCrLf & "FROM TempAperture" & NomePc & "  WHERE Seleziona=0"
        Dim rs As ADODB.Recordset
        rs = rrcd0
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.Close()
        Else
            rs.Close()
            rs = Nothing

            sql = "update TempSaldiAperture" & NomePc & "  set Seleziona=0"
            cn.Execute(sql)
            sql = "update TempAperture" & NomePc & "  set Seleziona=0"
            cn.Execute(sql)
            MsgBox("Non puoi cancellare tuute le scritture di aptertura")
            Exit Sub
        End If


        ' Once the check passes, the balance flags are copied onto the entries again, then the
        ' totals and the balances grid are refreshed.
        sql = "update TempAperture" & NomePc & " set   Seleziona = (SELECT Seleziona From TempSaldiAperture" & NomePc
        sql = sql & vbCrLf & " where  id=TempAperture" & NomePc & ".IdTransazione)"
        cn.Execute(sql)

        Calcola_totali()

        RidimensionaSaldi()
        Exit Sub

' Same reporting as EleErr: shows the error, saves the sql, and resumes at the next statement.
EleSaldiErr:

        MsgBox(Err.Description)

        SalvaInTxtComando(sql)

        Resume Next


    End Sub

End Class
