' Keeps a grid of project rows from the working table named ChiusuraFE followed by NomePc, and
' writes the user's edits and Chiudi flags back to it through ADODB on the shared connection cn.
' Each grid event first records the scroll position, the current row index and that row's IdNum in
' the shared fields PosStartEvdarex, PosDgvEvdarex and N_RigaEvdarex. Saved edits then run
' AggiornaSaldiChiusuraEvdarex and RidimensionaChiusuraEvdarex. Button16 passes each flagged row
' with a zero Saldo to RegistraChiusuraEvdarex and then rebuilds and reloads the table. A double
' click or F3 hands the row's project to another form and hides this one.
Imports ADODB

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub DataGridChiusuraEvdarex_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridChiusuraEvdarex.CellMouseClick
        ' With Resume Next in force, a failing statement such as a missing CurrentRow is skipped,
        ' so the position fields at the end may keep older values.
        On Error Resume Next

        If DataGridChiusuraEvdarex Is Nothing Then Exit Sub
        If IsNt(DataGridChiusuraEvdarex.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub

        Dim NomeColonna As String
        Dim Conto As Integer
        NomeColonna = DataGridChiusuraEvdarex.Columns(e.ColumnIndex).Name
        Conto = ControllaCheckCell(DataGridChiusuraEvdarex, e.ColumnIndex)

        ' For the share and amount columns, a click opens the editor straight away with the cell's
        ' text selected; CellEndEdit does the saving.
        If NomeColonna = "QuotaDonor" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "QuotaOng" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "QuotaTerzi" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "DebitoDonor" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "CreditoOng" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "ProventiDonor" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "NuoviOneriCofin" Then
            DataGridChiusuraEvdarex.BeginEdit(True)
        ElseIf NomeColonna = "RisultatoEsercizio" Then
            DataGridChiusuraEvdarex.BeginEdit(True)

        ElseIf NomeColonna = "Chiudi" Then
            N_RigaEvdarex = DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.CurrentRow.Index).Cells("IdNum").Value
            PosStartEvdarex = DataGridCPO.FirstDisplayedScrollingRowIndex
            PosDgvEvdarex = DataGridCPO.CurrentRow.Index

            Dim Valore1 As Integer
            Valore1 = ControllaCheckCell(DataGridChiusuraEvdarex, e.ColumnIndex)
            ' The value read from the check cell has its sign flipped before it is stored in
            ' Chiudi.
            Valore1 = Valore1 * -1
            sql = "update  ChiusuraFE" & NomePc & " set Chiudi = " & Valore1
            sql = sql & vbCrLf & "  where IdNum=" & N_RigaEvdarex
            EseguiSqlComm(sql)
        End If

        ' This runs after every click, whichever column was hit, so the shared position always
        ' ends up pointing at the grid's current row.
        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex
        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index
        N_RigaEvdarex = DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.CurrentRow.Index).Cells("IdNum").Value

    End Sub
    ''' <summary>
    ''' Before an edit starts, the current position is recorded and the cell's old value is kept in
    ''' SalvaValore.
    ''' </summary>
    Private Sub DataGridChiusuraEvdarex_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridChiusuraEvdarex.CellBeginEdit
        Dim NomeColonna As String
        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex

        PosDgvEvdarex = 0
        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index
        N_RigaEvdarex = DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.CurrentRow.Index).Cells("IdNum").Value

        NomeColonna = DataGridChiusuraEvdarex.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' Resume Next leaves SalvaValore unchanged if the cell can't be read.
        SalvaValore = DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells(NomeColonna).Value
    End Sub
    ''' <summary>
    ''' Saves one edited cell. Where the value goes depends on the column, and every save is
    ''' followed by a balance refresh and a grid resize.
    ''' </summary>
    Private Sub DataGridChiusuraEvdarex_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridChiusuraEvdarex.CellEndEdit
        If DataGridChiusuraEvdarex Is Nothing Then Exit Sub
        If IsNt(DataGridChiusuraEvdarex.Rows.Count) Then Exit Sub
        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex

        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index
        ' A row with no IdNum can't be matched to a table row, so nothing is saved for it.
        If IsNt(DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells("IdNum").Value) Then Exit Sub

        N_RigaEvdarex = DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.CurrentRow.Index).Cells("IdNum").Value
        Dim Idproj As Object

        Idproj = DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.CurrentRow.Index).Cells("IdProgetto").Value

        Dim NomeColonna As String
        Dim Valore As String

        NomeColonna = DataGridChiusuraEvdarex.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' Resume Next is on for this read only; from the next line on, an error jumps to the
        ' handler at the end.
        Valore = DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells(NomeColonna).Value
        On Error GoTo errore

        ' Edits in any column outside this list end here, with no database write and no refresh.
        If NomeColonna <> "QuotaDonor" And NomeColonna <> "QuotaOng" And NomeColonna <> "QuotaTerzi" And NomeColonna <> "DebitoDonor" And _
            NomeColonna <> "CreditoOng" And NomeColonna <> "ProventiDonor" And NomeColonna <> "NuoviOneriCofin" And _
            NomeColonna <> "RecuperoQuoteStruttura" Then
            Exit Sub
        End If

        If IsNumeric(Valore) Then
            ' Dots become the current culture's decimal separator before CDec, so a value typed
            ' with a dot parses where the comma is the decimal separator.
            Valore = Replace(Valore, ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)

            Valore = CDec(Valore)
        End If

        ' These amount columns belong only to the closing row. The value is written to the row
        ' whose IdNum matches; Progetti is not touched.
        If NomeColonna = "DebitoDonor" Or NomeColonna = "CreditoOng" Or NomeColonna = "ProventiDonor" _
        Or NomeColonna = "NuoviOneriCofin" Or NomeColonna = "RecuperoQuoteStruttura" Then
            Dim S_qta As Decimal
            S_qta = CDec(Valore)

            rrcd1 = New Recordset
            sql = "Select  " & NomeColonna & " from ChiusuraFE" & NomePc & ""
            sql = sql & vbCrLf & " where  IdNum=" & N_RigaEvdarex
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The recordset's first and only field is the edited column, so index 0 takes the new
            ' value.
            rrcd1(0).Value = S_qta
            rrcd1.Update()
            rrcd1.Close()
            rrcd1 = New Recordset

            AggiornaSaldiChiusuraEvdarex()

        ElseIf NomeColonna = "QuotaDonor" Then
            'prima salva il valore prelevato da progetti

            Dim S_qta As Decimal
            S_qta = CDec(Valore)

            ' The donor share is written by project id rather than by IdNum. The update goes to
            ' the first row the query returns for that project.
            rrcd1 = New Recordset
            sql = "Select  " & NomeColonna & " from ChiusuraFE" & NomePc & ""
            sql = sql & vbCrLf & " where  IdProgetto=" & Idproj
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1(0).Value = S_qta
            rrcd1.Update()
            rrcd1.Close()
            rrcd1 = Nothing

            rrcd1 = New Recordset
            ' The donor share fixes the project's own share: QuotaOng in Progetti is recomputed
            ' from it and the stored QuotaTerzi.
            sql = "Select QuotaOng, QuotaTerzi" & " from Progetti"
            sql = sql & vbCrLf & " where  Id=" & Idproj
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' QuotaOng is derived as whatever remains of 100 after the donor and third-party
            ' shares, e.g. QuotaDonor 60 and QuotaTerzi 15 give QuotaOng 25. A donor share above
            ' 100 minus QuotaTerzi makes it negative. An empty QuotaTerzi counts as 0.
            If IsNt(rrcd1("QuotaTerzi").Value) Then
                S_qta = 100 - S_qta
            Else
                S_qta = 100 - S_qta - rrcd1("QuotaTerzi").Value
            End If
            rrcd1("QuotaOng").Value = S_qta
            rrcd1.Update()
            rrcd1.Close()
            rrcd1 = New Recordset

            AggiornaSaldiChiusuraEvdarex()

        ElseIf NomeColonna = "QuotaOng" Or NomeColonna = "QuotaTerzi" Then 'quota prelevata da progetti
            'prima salva il valore prelevato da progetti
            Dim S_qta As Decimal
            S_qta = CDec(Valore)

            rrcd1 = New Recordset
            sql = "Select  " & NomeColonna & " from Progetti"
            sql = sql & vbCrLf & " where  Id=" & Idproj
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1(0).Value = S_qta
            rrcd1.Update()
            rrcd1.Close()
            rrcd1 = Nothing

            rrcd1 = New Recordset
            sql = "Select  " & NomeColonna & " from ChiusuraFE" & NomePc & ""
            sql = sql & vbCrLf & " where  IdProgetto=" & Idproj
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1(0).Value = S_qta
            rrcd1.Update()
            rrcd1.Close()
            rrcd1 = New Recordset

            AggiornaSaldiChiusuraEvdarex()

        End If

        ' The row id and project are cleared once the save is done, so a later event can't reuse
        ' them by mistake.
        Idproj = 0
        N_RigaEvdarex = 0

        ' The grid is resized after every saved edit, and the position is recorded again from
        ' whatever row is current afterwards.
        Call RidimensionaChiusuraEvdarex()

        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex

        PosDgvEvdarex = 0
        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index

        Exit Sub
' Any failure during the save is shown and the statement is saved, then the edit stops.
errore:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        Exit Sub

    End Sub
    ''' <summary>
    ''' Entering a cell records the position and keeps the cell's value in SalvaValore. A database
    ''' null is kept as an empty string.
    ''' </summary>
    Private Sub DataGridChiusuraEvdarex_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridChiusuraEvdarex.CellEnter
        If IsNt(DataGridChiusuraEvdarex.Rows.Count) Then Exit Sub

        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex

        PosDgvEvdarex = 0
        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index
        N_RigaEvdarex = DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.CurrentRow.Index).Cells("IdNum").Value
        Dim NomeColonna As String

        NomeColonna = DataGridChiusuraEvdarex.Columns(e.ColumnIndex).Name
        SalvaValore = ""

        If Not IsDBNull(DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells(NomeColonna).Value) Then
            SalvaValore = DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells(NomeColonna).Value
        End If

    End Sub
    ''' <summary>
    ''' Opens the movements filter form for the current row's project. The shared filter ids are
    ''' cleared first, so no earlier selection carries over.
    ''' </summary>
    Private Sub DataGridChiusuraEvdarex_DoubleClick(sender As Object, e As EventArgs) Handles DataGridChiusuraEvdarex.DoubleClick

        If DataGridChiusuraEvdarex Is Nothing Then Exit Sub
        On Error Resume Next
        If IsNt(DataGridChiusuraEvdarex.Rows.Count) Then Exit Sub

        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex
        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index

        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0

        ' Only the project id is taken from the row; every other filter id stays 0 and N_Badge
        ' stays empty.
        If Not IsNt(DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells("IdProgetto").Value) Then
            Id_Progetto = DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells("IdProgetto").Value
        End If

        'mOVIMENTI --------------------------------------------------------
        Me.Cursor = Cursors.AppStarting

        ' The filter form gets this form's date range, and its check boxes are set before LoadForm
        ' shows it.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text

        MovimentiFiltri_Pd.Check14.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked

        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check13.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        MovimentiFiltri_Pd.Check15.CheckState = System.Windows.Forms.CheckState.Unchecked

        LoadForm("MovimentiFiltri_Pd", True)

        Me.Hide()

        ' The shared filter ids are cleared again once LoadForm returns.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Keyboard commands on the grid. Each path first records the scroll position and the current
    ''' row.
    ''' </summary>
    Private Sub DataGridChiusuraEvdarex_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGridChiusuraEvdarex.KeyUp
        On Error Resume Next
        If DataGridChiusuraEvdarex Is Nothing Then Exit Sub
        PosStartEvdarex = DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex
        PosDgvEvdarex = DataGridChiusuraEvdarex.CurrentRow.Index

        ' F12 is handled on its own and skips the shortcuts below.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 sets the height of the rows shown, and of rows created later, to 18.
            DataGridChiusuraEvdarex.RowTemplate.Height = 18
            For Each r As DataGridViewRow In DataGridChiusuraEvdarex.Rows
                r.Height = 18
            Next
        Else
            On Error Resume Next
            If IsNt(DataGridChiusuraEvdarex.Rows.Count) Then Exit Sub

            ' Ctrl with the open-bracket key shows a help message listing the grid's commands.
            If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Then
                MsgBox(S_InfoCtrlZ_SelectAll & vbCrLf & S_InfoCtrlX_UnSelectAll & vbCrLf & "Double Click - Contabilità" & vbCrLf & "F3 - Correggi Progetto")

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                Dim Risp
                ' The button style 4 + 32 asks a Yes/No question with a question icon; a return
                ' value of 7 means No, and then nothing changes.
                Risp = MsgBox(S_Ask_UnFlagtAll, 4 + 32)
                If Risp = 7 Then Exit Sub
                ' Ctrl+X clears the Chiudi flag on every row of the table, whatever its balance.
                sql = "update  ChiusuraFE" & NomePc & " set Chiudi = 0"
                EseguiSqlComm(sql)
                Call RidimensionaChiusuraEvdarex()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                Dim Risp As Integer
                Risp = MsgBox(S_Ask_FlagAll, 4 + 32)
                If Risp = 7 Then Exit Sub
                ' Ctrl+Z flags only rows that Button16 can close: zero Saldo, a nonzero
                ' DebitoDonor and a nonzero ProventiDonor or CreditoOng. Other rows keep their
                ' flag.
                sql = "update  ChiusuraFE" & NomePc & " set Chiudi = 1"
                sql = sql & vbCrLf & "  where Saldo =0 AND DebitoDonor<>0 AND ( ProventiDonor<> 0 OR CreditoOng<>0)"
                EseguiSqlComm(sql)
                Call RidimensionaChiusuraEvdarex()

            End If

            ' This check runs after the If chain above, so F3 is tested even when no Ctrl shortcut
            ' matched.
            Select Case eventArgs.KeyCode
                Case System.Windows.Forms.Keys.F3
                    On Error Resume Next
                    If IsNt(DataGridChiusuraEvdarex.Rows.Count) Then Exit Sub
                    If Not IsNt(DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells("idprogetto").Value) Then
                        Id_Progetto = DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Cells("idprogetto").Value
                    End If

                    ' F3 opens the project form on this row's project with Ripeti set, then hides
                    ' this form.
                    Ripeti = True
                    LoadForm("Project", True)
                    Me.Hide()

            End Select

        End If
    End Sub
    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising its own error for a cell value
    ''' it can't handle.
    ''' </summary>
    Private Sub DataGridChiusuraEvdarex_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridChiusuraEvdarex.DataError
        Dim ErrDes As String
        ErrDes = e.ToString
        e.ThrowException = False

    End Sub

    ''' <summary>
    ''' Posts the closing entries for every flagged row. The transaction, end and start dates are
    ''' checked in that order, and focus moves to the first one that is empty or not a date.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        On Error Resume Next
        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataTransazione.Focus()
            Exit Sub
        ElseIf IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        ElseIf IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataInizio.Focus()
            Exit Sub
        Else
            ' The transaction date must also pass ControllaDate, with the same date given as both
            ' bounds, before the user is asked to confirm.
            If Not ControllaDate(DataTransazione.Text, DataTransazione.Text, 10000001, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, 16)
                DataTransazione.Focus()
                Exit Sub
            End If

            Dim risp As Integer
            risp = MsgBox(S_SalvoPn, 4 + 32)
            If risp = 7 Then Exit Sub

            On Error GoTo errore

            Dim sqlPeriodi As String
            ' Only rows with a zero Saldo and Chiudi set to 1 are posted, in IdNum order. If there
            ' are none, the method returns without changing anything.
            sql = "SELECT   * FROM ChiusuraFE" & NomePc & " WHERE   Saldo =0 "
            sql = sql & vbCrLf & "  AND Chiudi =1"
            sql = sql & vbCrLf & " order by IdNum"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                rrcd0.Close()
                Exit Sub
            End If

            ' Moving to the last record makes RecordCount reliable before the progress step is
            ' worked out.
            rrcd0.MoveLast()
            ' The step spreads the bar's maximum over the rows; for example, a maximum of 100 and
            ' 4 rows gives 25 per row.
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            ProgressBar1.Visible = True
            PosizioneBarra = 0
            N_TransRR1 = 0

            rrcd0.MoveFirst()
            sqlPeriodi = ""

            Me.Cursor = Cursors.AppStarting

            While Not rrcd0.EOF
                ' Each posting uses the fixed currency code 1001. The project's site from
                ' Sede_progetto serves as both the competence and the administrative site.
                C_valuta1 = 1001
                C_Progetto1 = rrcd0.Fields("idprogetto").Value
                C_Comp = Sede_progetto(C_Progetto1)
                C_Amm = C_Comp

                Call RegistraChiusuraEvdarex(C_Comp, C_Amm, C_Progetto1, C_valuta1)

                ' A step that would reach or pass the maximum sends the bar back to 0, so Value
                ' never goes past Maximum.
                If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                    PosizioneBarra += PassiBarra
                Else
                    PosizioneBarra = 0
                End If
                ProgressBar1.Value = PosizioneBarra
                rrcd0.MoveNext()

            End While
            ProgressBar1.Visible = False

            rrcd0.Close()
            ' The counters accumulated by RegistraChiusuraEvdarex are reported and passed on only
            ' after every flagged row is processed.
            MsgBox(S_InfoRegTra & N_TransRR1 & S_InfoAnd & N_TransRR2)
            Call P_AggiornaLocoSerie(N_TransRR1, N_TransRR2, Id_SedeGlobale)

            Sede_Passaggio = 0
            ProgressBar1.Visible = False
            ' The working table is built again and reloaded, so the posted rows and their flags
            ' are replaced by fresh data.
            Call CreaTabChiusura()
            Call CaricaChiusuraEvdarex()
            Call RidimensionaChiusuraEvdarex()

            Me.Cursor = Cursors.Default

            Exit Sub
' Unlike CellEndEdit, this handler resumes at the statement after the one that failed, so the loop
' and the reload go on after the message.
errore:
            MsgBox(Err.Description)
            Call SalvaInTxtComando(sql)
            Resume Next

        End If
    End Sub

End Class
