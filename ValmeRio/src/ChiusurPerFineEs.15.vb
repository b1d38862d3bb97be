' Handles the keyboard on a grid of accounts whose selection flag is stored in the table named by
' NomeTabellaArrDC, and shows totals taken from that table. The grid's key handler records the
' scroll and current row positions in PosStart11 and PosDgv11. Each Ctrl shortcut updates the Sel
' column through EseguiSqlComm, then calls DGACalcolaTotali1 and DGARidimensiona1 so the totals
' are rebuilt after the data changes. Enter or Tab in the description box moves focus to
' DGACommand31.
Imports ADODB

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub DataGridDif2_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridDif2.KeyUp
        'On Error Resume Next
        If (DataGridDif2 Is Nothing) Then Exit Sub

        ' Positions are saved before the F12 branch exits, so that branch keeps them current too.
        PosStart11 = DataGridDif2.FirstDisplayedScrollingRowIndex
        If DataGridDif2.CurrentRow IsNot Nothing Then PosDgv11 = DataGridDif2.CurrentRow.Index



        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridDif2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridDif2.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        'On Error Resume Next
        If IsNt(DataGridDif2.Rows.Count) Then Exit Sub


        ' Saved again here, after the early exits, so that the shortcuts below work from the
        ' current scroll position.
        PosStart11 = DataGridDif2.FirstDisplayedScrollingRowIndex
        PosDgv11 = 0


        PosDgv11 = DataGridDif2.CurrentRow.Index

        ' And binds tighter than Or, so this branch runs for Ctrl plus the open-bracket key, or
        ' for F3 pressed alone.
        If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
            MsgBox("<Ctrl> + A - Togli il conto" & vbCrLf &
                   "<Ctrl> + B - Aggiungi il conto" & vbCrLf &
                   S_InfoCtrlX_UnSelectAll() & vbCrLf &
                   S_InfoCtrlZ_SelectAll() & vbCrLf
            )
        End If


        If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
            N_riga = DataGridDif2.Rows(DataGridDif2.CurrentRow.Index).Cells("idtransazione").Value
            ' The filter is by idConto, so every row of the current row's account is cleared, not
            ' just the focused transaction. N_riga keeps that row's idtransazione.
            sql = "update " & NomeTabellaArrDC & " set Sel = 0 where idConto = " & DataGridDif2.Rows(DataGridDif2.CurrentRow.Index).Cells("idconto").Value
            EseguiSqlComm(sql)
            DGACalcolaTotali1()
            DGARidimensiona1()
        End If

        If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
            N_riga = DataGridDif2.Rows(DataGridDif2.CurrentRow.Index).Cells("idtransazione").Value
            sql = "update " & NomeTabellaArrDC & " set Sel = 1 where idConto = " & DataGridDif2.Rows(DataGridDif2.CurrentRow.Index).Cells("idconto").Value
            EseguiSqlComm(sql)
            DGACalcolaTotali1()
            DGARidimensiona1()
        End If

        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            ' Answering No leaves the method before the table is updated, so the totals are not
            ' recomputed.
            If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = MsgBoxResult.No Then Exit Sub
            sql = "update " & NomeTabellaArrDC & " set Sel = 0 "
            EseguiSqlComm(sql)
            DGACalcolaTotali1()
            DGARidimensiona1()
        End If


        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = MsgBoxResult.No Then Exit Sub
            sql = "update " & NomeTabellaArrDC & " set Sel = 1 "
            EseguiSqlComm(sql)
            DGACalcolaTotali1()
            DGARidimensiona1()
        End If
        Exit Sub

        MsgBox(Err.Description)
        'Resume Next
    End Sub
    Private Sub DGADescrizione1_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DGADescrizione1.KeyPress
        ' Code 13 is Enter and 9 is Tab. Setting Handled stops the key from reaching the text box
        ' before focus moves.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' On Error Resume Next
            DGACommand31.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Runs two SUM(Euro) queries over rows with Curr = 0. The first gives the overall balance and
    ''' the second the balance of the selected rows.
    ''' </summary>
    Private Sub DGACalcolaTotali1()

        'On Error Resume Next
        Dim dbArr11 As Recordset
        ' One recordset serves both queries. It is closed after each one so it can be opened
        ' again.
        dbArr11 = New Recordset
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(Euro ) As Saldo"
        sql = sql & vbCrLf & " from " & NomeTabellaArrDC
        sql = sql & " Where  " & NomeTabellaArrDC & ".Curr  =0 "
        DGAsaldoProgetti.Text = FormatNumber(0, 2)

        With dbArr11
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' SUM over no matching rows returns one row holding NULL. That row is not EOF, so
                ' the NULL is mapped to 0 and shown as 0.00.
                Dim ImportoSalFrom As Double = If(IsDBNull(.Fields("saldo").Value), 0.0, .Fields("saldo").Value)
                DGAsaldoProgetti1.Text = FormatNumber(ImportoSalFrom, 2)
            End If
            .Close()
        End With

        DGAsaldoProgettiSel.Text = ""
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(Euro ) As Saldo"
        sql = sql & vbCrLf & " from " & NomeTabellaArrDC
        ' A row counts as selected when Sel is 1 or -1.
        sql = sql & " Where  " & NomeTabellaArrDC & ".Curr  =0 and (Sel = 1 or Sel = -1)"
        DGAsaldoProgetti.Text = FormatNumber(0, 2)

        With dbArr11
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Dim ImportoSalFrom As Double = If(IsDBNull(.Fields("saldo").Value), 0.0, .Fields("saldo").Value)
                DGAsaldoProgettiSel.Text = FormatNumber(ImportoSalFrom, 2)
            End If
            .Close()
        End With

        ' Puts the mouse pointer back to the default cursor after the totals are shown.
        Me.Cursor = Cursors.Default
        Exit Sub

    End Sub

End Class
