' Handles the user actions of a form that lists rows of NomeTabellaUFC in DataGridDiffC and lets
' the user flag them through the Sel column. Keyboard shortcuts on the grid flag or unflag every
' row with one UPDATE, then reload the grid and its totals. Two check boxes switch between
' DataGridDiffC and two alternative grids, showing one at a time. Button21 checks the transaction
' date, walks the grid row by row, passes each flagged row to Aggiorna_LggGCFdo and deletes it
' from NomeTabellaUFC. Other buttons copy a grid through the clipboard into a workbook and save
' it, and F6 on two fields opens MovimentiFiltri_Pd with this form's dates and shared global ids,
' then hides this form.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub DataGridDiffC_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGridDiffC.KeyUp

        ' Resume Next keeps the handler running when CurrentRow is Nothing, for example on an
        ' empty grid, instead of raising an error.
        On Error Resume Next

        If DataGridDiffC Is Nothing Then Exit Sub


        ' Every key release records the first visible row and the current row index in these
        ' form-level fields, before any reload below can change the grid.
        PosStartDCPO1 = Me.DataGridDiffC.FirstDisplayedScrollingRowIndex
        PosDgvDCPO1 = Me.DataGridDiffC.CurrentRow.Index


        If eventArgs.KeyCode = Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridDiffC.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridDiffC.Rows
                r.Height = 19
            Next

            Exit Sub


        End If

        On Error Resume Next

        If IsNothing.IsNt(DataGridDiffC.Rows.Count) = True Then Exit Sub

        PosStartDCPO1 = Me.DataGridDiffC.FirstDisplayedScrollingRowIndex

        ' PosDgvDCPO1 is set to 0 first, so that if reading CurrentRow fails under Resume Next the
        ' field holds 0 rather than an older index.
        PosDgvDCPO1 = 0
        PosDgvDCPO1 = Me.DataGridDiffC.CurrentRow.Index

        ' Ctrl+[ or F3 only shows the shortcut help, and the flag actions sit in the Else branch,
        ' so they never run for these keys. In each test = binds tighter than And, so Control is
        ' combined with the result of the key comparison.
        If (eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.OemOpenBrackets) Or
               (eventArgs.KeyCode = Keys.F3) Then
            MsgBox(S_InfoCtrlZ_SelectAll() & vbNewLine &
                   S_InfoCtrlX_UnSelectAll())
        Else
            If eventArgs.Control And eventArgs.KeyCode = Keys.X Then

                ' Answering No leaves the table untouched. Yes clears Sel on every row of
                ' NomeTabellaUFC, because the UPDATE has no WHERE clause, and the grid and totals
                ' are then rebuilt to show it.
                If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

                sql = "update " & NomeTabellaUFC & " set Sel = 0 "

                EseguiSqlComm(sql)

                RidimensionaDataGridDiffC()
                CalcolaTotaliGDC()

            End If


            If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then

                ' Mirror of Ctrl+X: after confirmation Sel becomes 1 on every row of
                ' NomeTabellaUFC, which makes all rows candidates for Button21.
                If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

                sql = "update " & NomeTabellaUFC & " set Sel = 1 "

                EseguiSqlComm(sql)

                RidimensionaDataGridDiffC()
                CalcolaTotaliGDC()

            End If
        End If
    End Sub

    Private Sub DescrizioneGCaFdo_Enter(eventSender As Object, eventArgs As EventArgs) Handles DescrizioneGCaFdo.Enter
        With DescrizioneGCaFdo

            ' Selecting the whole text on entry lets typing replace the description at once.
            .Select(0, Len(.Text))

        End With
    End Sub

    Private Sub DescrizioneGCaFdo_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DescrizioneGCaFdo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) and Tab (9) are swallowed so they insert no character, and focus jumps to
        ' Button23 instead of following the tab order.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            Button23.Focus()
        End If
    End Sub

    Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
        ' CheckBox2 and CheckBox5 choose which of the three grids is visible. Checking one reloads
        ' its grid, hides the other two and unchecks the other box; unchecking reloads
        ' DataGridDiffC and shows it alone.
        If CheckBox2.CheckState = CheckState.Checked Then
            RidimensionaDataGridDiffCComp()
            DataGridDiffC.Visible = False
            DataGridDiffCComp.Visible = True
            DataGridDiffCCompPr.Visible = False
            CheckBox5.CheckState = CheckState.Unchecked
        Else
            RidimensionaDataGridDiffC()
            DataGridDiffC.Visible = True
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = False
            CheckBox2.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Same scheme as CheckBox2, with DataGridDiffCCompPr as the alternative view.
    ''' </summary>
    Private Sub CheckBox5_Click(sender As Object, e As EventArgs) Handles CheckBox5.Click
        If CheckBox5.CheckState = CheckState.Checked Then
            RidimensionaDataGridDiffCCompPr()
            DataGridDiffC.Visible = False
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = True
            CheckBox2.CheckState = CheckState.Unchecked
        Else
            RidimensionaDataGridDiffC()
            DataGridDiffC.Visible = True
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = False
            CheckBox5.CheckState = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' GetExcel opens the workbook from the temp folder, and the whole grid is copied through the
    ''' clipboard and pasted at A1 of the ExpForm sheet. Rows and columns are then resized, and
    ''' column A is deleted with cells shifting left. The clipboard keeps the copied grid
    ''' afterwards.
    ''' </summary>
    Private Sub Button30_Click(sender As Object, e As EventArgs) Handles Button30.Click
        Dim NomeFile As String

        DataGridCPr_Cr.Visible = True

        If (DataGridCPr_Cr Is Nothing) Then Exit Sub

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True

        FocusSheet("ExpForm")

        DataGridCPr_Cr.SelectAll()

        Clipboard.SetDataObject(DataGridCPr_Cr.GetClipboardContent)

        xlSheet.Range("A1").Activate()

        xlSheet.Paste()

        xlSheet.Cells.Select()

        ' The fixed height is applied before AutoFit, which then sizes each row to its pasted
        ' content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()

        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()

        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        ' Project and site are each appended after an underscore when not empty. Because the base
        ' already ends in an underscore, project P1 and site S2 give C_DebitiCrediti__P1_S2.
        NomeFile = "C_DebitiCrediti_"

        If IsNothing.IsNt(DcProgettoL.Text) = False Then
            NomeFile = NomeFile & "_" & DcProgettoL.Text
        End If

        If IsNothing.IsNt(DCSede.Text) = False Then
            NomeFile = NomeFile & "_" & DCSede.Text
        End If

        SalvaXls(NomeFile)

    End Sub

    ''' <summary>
    ''' Same export sequence as Button30, applied to DataGridCaOng and saved under the
    ''' ChiusuraOneriAOng_ base name.
    ''' </summary>
    Private Sub Button34_Click(sender As Object, e As EventArgs) Handles Button34.Click
        Dim NomeFile As String

        DataGridCaOng.Visible = True

        If (DataGridCaOng Is Nothing) Then Exit Sub

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True

        FocusSheet("ExpForm")

        DataGridCaOng.SelectAll()

        Clipboard.SetDataObject(DataGridCaOng.GetClipboardContent)

        xlSheet.Range("A1").Activate()

        xlSheet.Paste()

        xlSheet.Cells.Select()

        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()

        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()

        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        NomeFile = "ChiusuraOneriAOng_"

        If IsNothing.IsNt(DcProgettoL.Text) = False Then
            NomeFile = NomeFile & "_" & DcProgettoL.Text
        End If


        If IsNothing.IsNt(DCSede.Text) = False Then
            NomeFile = NomeFile & "_" & DCSede.Text
        End If

        SalvaXls(NomeFile)
    End Sub

    ''' <summary>
    ''' CheckBox3 and CheckBox4 act as a pair with at most one checked: checking one clears the
    ''' other, while unchecking leaves the other as it is.
    ''' </summary>
    Private Sub CheckBox3_Click(sender As Object, e As EventArgs) Handles CheckBox3.Click
        If Me.CheckBox3.CheckState = CheckState.Checked Then Me.CheckBox4.CheckState = CheckState.Unchecked
    End Sub

    Private Sub CheckBox4_Click(sender As Object, e As EventArgs) Handles CheckBox4.Click
        If Me.CheckBox4.CheckState = CheckState.Checked Then Me.CheckBox3.CheckState = CheckState.Unchecked
    End Sub

    ''' <summary>
    ''' Opening SitgenDC needs both Id_SedeGlobale of 1 or less and AB_Inserisci set. Otherwise the
    ''' not-authorised message is shown and this form stays open.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        TreatForms.LoadForm("SitgenDC", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Each row of DataGridDiffC whose Sel is not 0 goes to Aggiorna_LggGCFdo when it has a
    ''' SaldoGiroconto value, and is then deleted from NomeTabellaUFC unless an error was raised for
    ''' it. At the end the grid and totals are rebuilt.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim C1 As Double
        Dim Contatore As Double

        ' The transaction date must be filled in and parse as a date; otherwise focus returns to
        ' the field and nothing is processed.
        If (IsNothing.IsNt(DataTransazione.Text)) OrElse IsDate(DataTransazione.Text) = False Then
            DataTransazione.Focus()
            Exit Sub
        End If

        ' A result of 0 or less rejects a date equal to LaDataDef() as well as earlier ones, so
        ' only a strictly later date passes.
        If (DateTime.Compare(CDate(DataTransazione.Text), LaDataDef())) <= 0 Then
            DataTransazione.Focus()
            Exit Sub
        End If

        ' ControllaDate receives the transaction date as both of its first two arguments, together
        ' with the global site. A False result shows S_WrongDate and stops before any row is
        ' touched.
        If (ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 10000001, Id_SedeGlobale)) = False Then
            MsgBox(S_WrongDate, vbCritical)
            DataTransazione.Focus()
            Exit Sub
        End If

        On Error Resume Next
        ' The grid is reloaded before processing, so the loop works on the current table contents.
        ' When CheckBox2 is checked the comparison grid is the one reloaded, but the loop below
        ' always reads DataGridDiffC.
        If CheckBox2.CheckState = CheckState.Checked Then
            RidimensionaDataGridDiffCComp()
        Else
            RidimensionaDataGridDiffC()

        End If

        CalcolaTotaliGDC()
        iii = 0
        Inizio = 0
        Fine = 0
        N_regI = 0
        ProgressBar1.Visible = True
        PosStart1 = Me.DataGridDiffC.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0

        If IsNothing.IsNt(DataGridDiffC.Rows.Count) = True Then Exit Sub

        On Error Resume Next


        N_regI = 0

        C_rig = 0
        C1 = ProgressBar1.Maximum / DataGridDiffC.Rows.Count
        Contatore = 0

        ' The progress step is 10000 divided by the row count, so with 400 rows each row advances
        ' Contatore by 25. When it passes ProgressBar1.Maximum it restarts at 0 instead of going
        ' beyond the bar's range.
        C1 = 10000 / DataGridDiffC.Rows.Count

        ' C_rig is the row index and is advanced on every path through the body (skip, error or
        ' delete, including after DbErrorHandler), so the loop ends after the last row.
        Do Until (C_rig = DataGridDiffC.Rows.Count + 0)


            Contatore = Contatore + C1

            If Contatore > ProgressBar1.Maximum Then
                Contatore = 0
            End If
            ProgressBar1.Visible = True
            ProgressBar1.Value = Contatore


            DataGridDiffC.Rows(C_rig).Selected = True

            ' Rows whose Sel cell is 0 are skipped untouched; any other value counts as flagged.
            Dim Sel As Integer = DataGridDiffC.Rows(C_rig).Cells("Sel").Value

            If Sel = 0 Then
                C_rig = C_rig + 1
                Continue Do
            End If

            sql = sql & vbNewLine & " ,  [OneriDiffCambio] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [ProventiDiffCambio] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [DiffCambioEsercizio] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [AperturaFondo] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [VariazioneFondo] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [FondoDiffCambio] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [DiffCambiNonReal] [Decimal] (18,2)  NULL "
            sql = sql & vbNewLine & " ,  [ProvGiroconto] [ProvGiroconto] (18,2)  NULL "

            sql = sql & vbNewLine & " ,  [SaldoGiroconto] [Decimal] (18,2)  NULL "
            On Error Resume Next
            ' Err is cleared just before SaldoGiroconto is read, so the check after the call sees
            ' only errors from that read or from Aggiorna_LggGCFdo for this row.
            Err.Clear()
            Dim SaldoGiroconto As Double = DataGridDiffC.Rows(C_rig).Cells("SaldoGiroconto").Value

            If IsNothing.IsNt(SaldoGiroconto) = False Then
                Aggiorna_LggGCFdo(DataGridDiffC, C_rig)
            End If

            ' On an error the message is shown and the row is skipped without the delete, so it
            ' stays in NomeTabellaUFC for a later run.
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                Err.Clear()
                C_rig = C_rig + 1
                Continue Do
            End If

            ' Every flagged row whose posting did not fail is deleted from NomeTabellaUFC by
            ' idtransazione, including rows with no SaldoGiroconto to post.
            sql = "Delete From " & NomeTabellaUFC

            sql = sql & vbNewLine & " where idtransazione =" & DataGridDiffC.Rows(C_rig).Cells("idtransazione").Value

            ' A failed DELETE jumps to DbErrorHandler, which shows the message and resumes at the
            ' row increment, so the loop goes on. The next pass sets Resume Next again before the
            ' posting.
            On Error GoTo DbErrorHandler
            cn.Execute(sql)
            C_rig = C_rig + 1
        Loop

        ' The range shown is whatever N_regI and N_RegF hold after the rows have been processed.
        MsgBox("Numeri di registrazione da " & N_regI & " a " & N_RegF)

        ProgressBar1.Visible = False

        On Error Resume Next
        ' After the deletions CheckBox2 is cleared, and DataGridDiffC and its totals are rebuilt
        ' from the table.
        CheckBox2.CheckState = CheckState.Unchecked

        RidimensionaDataGridDiffC()
        CalcolaTotaliGDC()

        Me.Cursor = Cursors.Default
        Exit Sub

' Reached only when cn.Execute fails inside the loop; Resume Next continues at the statement after
' it.
DbErrorHandler:
        MsgBox(Err.Description)

        Resume Next

    End Sub

    ''' <summary>
    ''' CheckBox2 takes priority over CheckBox5, and with neither checked DataGridDiffC is used. The
    ''' chosen grid is reloaded and made the only visible one before its content is exported.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click

        Dim NomeFile As String

        If CheckBox2.CheckState = CheckState.Checked Then
            RidimensionaDataGridDiffCComp()
            DataGridDiffC.Visible = False
            DataGridDiffCComp.Visible = True
            DataGridDiffCCompPr.Visible = False

            If (DataGridDiffCComp Is Nothing) Then Exit Sub

        ElseIf CheckBox5.CheckState = CheckState.Checked Then
            RidimensionaDataGridDiffCCompPr()
            DataGridDiffC.Visible = False
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = True

            If (DataGridDiffCCompPr Is Nothing) Then Exit Sub
        Else
            RidimensionaDataGridDiffC()
            DataGridDiffC.Visible = True
            DataGridDiffCComp.Visible = False
            DataGridDiffCCompPr.Visible = False

            If (DataGridDiffC Is Nothing) Then Exit Sub
        End If

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True

        FocusSheet("ExpForm")


        ' The same priority order is tested again, so the grid copied is the one just reloaded.
        If CheckBox2.CheckState = CheckState.Checked Then
            DataGridDiffCComp.Visible = True

            DataGridDiffCComp.SelectAll()

            Clipboard.SetDataObject(DataGridDiffCComp.GetClipboardContent)
        ElseIf CheckBox5.CheckState = CheckState.Checked Then
            DataGridDiffCCompPr.Visible = True
            DataGridDiffCCompPr.SelectAll()

            Clipboard.SetDataObject(DataGridDiffCCompPr.GetClipboardContent)

        Else
            DataGridDiffC.Visible = True
            DataGridDiffC.SelectAll()

            Clipboard.SetDataObject(DataGridDiffC.GetClipboardContent)
        End If

        xlSheet.Range("A1").Activate()

        xlSheet.Paste()

        xlSheet.Cells.Select()

        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()

        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()

        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        ' Here the base name has no trailing underscore, so project P1 and site S2 give
        ' FdiDiff_Cambi_P1_S2.
        NomeFile = "FdiDiff_Cambi"

        If IsNothing.IsNt(DcProgettoL.Text) = False Then
            NomeFile = NomeFile & "_" & DcProgettoL.Text
        End If


        If IsNothing.IsNt(DCSede.Text) = False Then
            NomeFile = NomeFile & "_" & DCSede.Text
        End If

        SalvaXls(NomeFile)
    End Sub

    ''' <summary>
    ''' F6 opens MovimentiFiltri_Pd on the account from Id_contoFdoRischiCambioP for this form's
    ''' dates. Nothing happens when that account is empty or either date is empty or not a valid
    ''' date.
    ''' </summary>
    Private Sub VFdoRischiCambioP1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles VFdoRischiCambioP1.KeyUp
        Dim keyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 keeps only the modifier bits (Shift 1, Control 2, Alt 4), so
        ' keyData is 0 only when the key is pressed alone.
        Dim keyData As Short = eventArgs.KeyData \ &H10000

        Dim ContoLetto As Double
        ContoLetto = Id_contoFdoRischiCambioP()

        If IsNothing.IsNt(ContoLetto) = True Then Exit Sub

        If keyCode = System.Windows.Forms.Keys.F6 And keyData = 0 Then
            If IsNothing.IsNt(DataFine.Text) = True Then Exit Sub

            If IsNothing.IsNt(DataInizio.Text) = True Then Exit Sub

            If IsDate(DataFine.Text) = False Then Exit Sub

            If IsDate(DataInizio.Text) = False Then Exit Sub

            NomeContabilità = "Partitadoppia"

            On Error Resume Next

            ' Project, currency and site ids go into shared globals while the other form loads.
            ' They are put back to 0 once it has been activated.
            Id_Progetto = C_Progetto
            Id_Valuta = C_valuta1
            Id_SedeCompetenza = C_Sede

            Id_conto = Id_contoFdoRischiCambioP()


            ' The filter controls are set both before and after LoadForm, so the dates and check
            ' boxes end as given here whatever values loading assigns to them.
            MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
            MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
            MovimentiFiltri_Pd.Check1.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = Windows.Forms.CheckState.Checked

            TreatForms.LoadForm("MovimentiFiltri_Pd", True)

            MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
            MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
            MovimentiFiltri_Pd.Check1.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = Windows.Forms.CheckState.Checked

            MovimentiFiltri_Pd.Activate()
            Id_Progetto = 0
            Id_Valuta = 0
            Id_SedeCompetenza = 0
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' The wait cursor shows while SitgenChiusure loads; this form is then hidden, not closed.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Me.Cursor = Cursors.AppStarting
        TreatForms.LoadForm("SitgenChiusure", True)
        Me.Hide()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same F6 behaviour as VFdoRischiCambioP1_KeyUp, using the account from
    ''' Id_contoSpravvRischiCambioP.
    ''' </summary>
    Private Sub SCambioP1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles SCambioP1.KeyUp
        Dim keyCode As Short = eventArgs.KeyCode
        Dim keyData As Short = eventArgs.KeyData \ &H10000

        Dim ContoLetto As Double
        ContoLetto = Id_contoSpravvRischiCambioP()

        If IsNothing.IsNt(ContoLetto) = True Then Exit Sub

        If keyCode = System.Windows.Forms.Keys.F6 And keyData = 0 Then
            If IsNothing.IsNt(DataFine.Text) = True Then Exit Sub

            If IsNothing.IsNt(DataInizio.Text) = True Then Exit Sub

            If IsDate(DataFine.Text) = False Then Exit Sub

            If IsDate(DataInizio.Text) = False Then Exit Sub

            NomeContabilità = "Partitadoppia"

            On Error Resume Next

            Id_Progetto = C_Progetto
            Id_Valuta = C_valuta1
            Id_SedeCompetenza = C_Sede

            Id_conto = Id_contoSpravvRischiCambioP()


            MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
            MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
            MovimentiFiltri_Pd.Check1.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = Windows.Forms.CheckState.Checked

            TreatForms.LoadForm("MovimentiFiltri_Pd", True)
            MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
            MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
            MovimentiFiltri_Pd.Check1.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = Windows.Forms.CheckState.Checked

            MovimentiFiltri_Pd.Activate()

            Id_Progetto = 0
            Id_Valuta = 0
            Id_SedeCompetenza = 0
            Me.Hide()
        End If



    End Sub
End Class
