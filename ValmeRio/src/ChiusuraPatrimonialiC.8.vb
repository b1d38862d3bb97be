' Closes out balances from a form. Three buttons (Command3, Command5, Command6) each run the same
' checks and then post closing entries. Each one checks the description and the two dates, checks
' the registration date against every ticked project and against project 10000001, then walks the
' ticked rows of NomeTabella and calls a posting routine for each row. Rows are ticked in the grid
' through the spunta column, and each tick is written straight back to NomeTabella. The rest of
' the form handles date and contact entry, an Excel export and grid navigation.
Imports ADODB

Partial Friend Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    Private Sub Command3_Click(eventSender As Object, eventArgs As EventArgs) Handles Command3.Click
        ' Answering No leaves everything untouched. From here on, every early exit happens before
        ' any row is posted.
        If MsgBox(S_Sicuro(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
        ' Inizio and Fine are zeroed here and read only after the posting loop, where they are
        ' passed to P_AggiornaLocoSerie and shown to the user. Their final values are whatever the
        ' loop's routines leave in them.
        Inizio = 0 : Fine = 0
        If IsNothing.IsNt(Descrizione.Text) Then
            ' Each validation failure raises the shared ApriDbSede.Errore flag, moves focus to the
            ' field at fault and stops.
            ApriDbSede.Errore = True
            Descrizione.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            Data.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            DataReg.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            Data.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            Data.Focus()
            Exit Sub
        End If


        ' From here, runtime errors are skipped and execution goes on with the next statement. A
        ' failing step therefore does not stop the rest of the handler.
        On Error Resume Next

        With rrcd3
            ' This pre-check runs over every row in StringaExportDataGrid1. It ensures that no
            ' posting starts unless the registration date is accepted for every ticked project.
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                C_ProgettoTemp = !idprogettorendiconto
                ' Spunta = -1 is the ticked state. ControllaDate gets the registration date as
                ' both bounds. On the first project it rejects, the user sees the project's short
                ' title, the recordset is closed and the whole run is abandoned.
                If !Spunta = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
                    MsgBox(S_WrongDate() & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                    DataReg.Focus()
                    .Close()
                    Exit Sub
                End If
                .MoveNext()
            Loop
            .Close()
        End With
        Ridimensiona()
        ' The run stops when IsNt judges the grid's row count empty, so there is nothing to post.
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' PosDgv1 is zeroed first so that, with errors skipped, a grid with no current row leaves
        ' the saved row at 0 instead of a stale value.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Id_Progetto = 10000001
        ' Project 10000001 is checked separately from the ticked projects. A rejected date stops
        ' the run here as well.
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate())
            DataReg.Focus() : Exit Sub
        End If

        DataGrid1.Rows.Item(0).Selected = True
        ProgressBar1.Visible = True

        ' Any nonzero spunta counts as ticked. These are the values written by
        ' DataGrid1_CellMouseClick.
        sql = "select * from " & NomeTabella & " where not spunta = 0"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no ticked rows, the recordsets are closed and the form is reset without posting
        ' anything.
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimento() : Exit Sub
        End If

        Do While Not rrcd0.EOF
            ' Both amounts are withdrawals minus deposits. For example, withdrawals of 500 and
            ' deposits of 200 give 300, while the reverse gives -300.
            importo = rrcd0!importoprelievi - rrcd0!importodepositi
            Euro = rrcd0!europrelievi - rrcd0!eurodepositi
            Dim Id_sedeCompetenza As Double = rrcd0!IdSedeCompetenza
            Dim Id_SedeAmm As Double = rrcd0!IdSedeAmm
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            ' rrcd4 is reopened on partitadoppia, filtered to idtransazione = 0, on every pass. It
            ' is therefore open whenever the posting routine for that row runs.
            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Rows belonging to project 10000001 are skipped here. All other rows are closed using
            ' both their competence branch and their administrative branch.
            If Not rrcd0!idprogettorendiconto = 10000001 Then
                Estingui(Id_sedeCompetenza, Id_SedeAmm)
            End If
            ' The bar wraps to 0 when the next step would reach Maximum. With Maximum 100 and a
            ' step of 30 it shows 30, 60, 90, then 0.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        ' Close_rrcd runs before P_AggiornaLocoSerie, and the form is reset and the closures list
        ' reloaded last, so the grid reflects the posted rows.
        Close_rrcd()
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        Prepara_inserimento()
        Ridimensiona()
        CaricaChiusure()
    End Sub
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        ' The shared transaction, branch and row values are cleared before closing, so nothing
        ' from this form carries over.
        N_transizione = 0 : Sede_Passaggio = 0 : N_riga = 0
        Me.Close()
        Exit Sub

    End Sub
    ''' <summary>
    ''' This runs the same checks as Command3, but each ticked row goes to ChiudiAONG(1, 1, 1001),
    ''' whatever its project or branch, and P_AggiornaLocoSerie is not called afterwards.
    ''' </summary>
    Private Sub Command5_Click(eventSender As Object, eventArgs As EventArgs) Handles Command5.Click
        If MsgBox(S_Sicuro(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

        If IsNothing.IsNt(Descrizione.Text) Then
            ApriDbSede.Errore = True
            Descrizione.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            Data.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            DataReg.Focus()
            Exit Sub
        End If

        On Error Resume Next

        With rrcd3
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                C_ProgettoTemp = !idprogettorendiconto
                If !Spunta = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
                    MsgBox(S_WrongDate() & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                    DataReg.Focus()
                    .Close()
                    Exit Sub
                End If
                .MoveNext()
            Loop
            .Close()
        End With

        Ridimensiona()
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Id_Progetto = 10000001
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate())
            DataReg.Focus() : Exit Sub
        End If

        DataGrid1.Rows.Item(0).Selected = True
        ProgressBar1.Visible = True

        sql = "select * from " & NomeTabella & " where not spunta = 0"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimento() : Exit Sub
        End If
        ' Here the counters are reset only after the empty-selection exit, just before posting
        ' begins.
        Inizio = 0 : Fine = 0
        Do While Not rrcd0.EOF

            importo = rrcd0!importoprelievi - rrcd0!importodepositi
            Euro = rrcd0!europrelievi - rrcd0!eurodepositi


            Tbloutput1 = "select * from partitadoppia where idtransazione =0"

            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ChiudiAONG(1, 1, 1001)

            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        Close_rrcd()
        Sede_Passaggio = 0
        MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
        ProgressBar1.Visible = False
        Prepara_inserimento()
        Ridimensiona()
        CaricaChiusure()
    End Sub
    ''' <summary>
    ''' This is the same flow as Command3, except that every ticked row, including project 10000001,
    ''' is passed to Estingui with its competence branch as both arguments.
    ''' </summary>
    Private Sub Command6_Click(eventSender As Object, eventArgs As EventArgs) Handles Command6.Click
        If MsgBox(S_Sicuro(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
        Inizio = 0 : Fine = 0
        If IsNothing.IsNt(Descrizione.Text) Then
            ApriDbSede.Errore = True
            Descrizione.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            Data.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            ApriDbSede.Errore = True
            MsgBox(S_WrongDate())
            DataReg.Focus()
            Exit Sub
        End If

        On Error Resume Next

        With rrcd3
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                C_ProgettoTemp = !idprogettorendiconto
                If !Spunta = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
                    MsgBox(S_WrongDate() & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                    DataReg.Focus()
                    .Close()
                    Exit Sub
                End If
                .MoveNext()
            Loop
            .Close()
        End With

        Ridimensiona()
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Id_Progetto = 10000001
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate())
            DataReg.Focus() : Exit Sub
        End If

        DataGrid1.Rows.Item(0).Selected = True
        ProgressBar1.Visible = True

        sql = "select * from " & NomeTabella & " where not spunta = 0"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimento() : Exit Sub
        End If

        Do While Not rrcd0.EOF

            importo = rrcd0!importoprelievi - rrcd0!importodepositi
            Euro = rrcd0!europrelievi - rrcd0!eurodepositi
            Dim Id_SedeSorgente As Double = rrcd0!IdSedeCompetenza

            Tbloutput1 = "select * from partitadoppia where idtransazione =0"

            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Estingui(Id_SedeSorgente, Id_SedeSorgente)

            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        Close_rrcd()
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        Sede_Passaggio = 0
        MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
        ProgressBar1.Visible = False
        Prepara_inserimento()
        Ridimensiona()
        CaricaChiusure()
    End Sub
    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click
        If DataGrid1 Is Nothing Then Exit Sub

        ' The export goes to a fixed ExpForm workbook in the temporary folder, and the sheet of
        ' the same name is given focus.
        Dim NomeFile As String = NomeFolderTemp & "\ExpForm.xlsx"
        Dim NomePagina As String = ("ExpForm")

        GetExcel(NomeFile) : MyXl.Application.Visible = True : FocusSheet(NomePagina)
        ' The whole grid is copied through the clipboard, so the previous clipboard content is
        ' replaced.
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A1").Activate() : xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4#
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' The paste starts at A1, so deleting column A removes the first pasted column and shifts
        ' the rest left.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        SalvaXls(Me.Name)
    End Sub
    Private Sub Data_Enter(eventSender As Object, eventArgs As EventArgs) Handles Data.Enter
        Me.Cursor = Cursors.Default
        With Data
            ' The whole date text is selected on entry, so typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            ' Enter on a non-empty date runs Formatta_data, which returns the reformatted date in
            ' Val_Data and its validity in valida.
            If Not IsNothing.IsNt(Data.Text) = True Then
                Val_Data = Data.Text
                Formatta_data(Val_Data, valida)
                ' An invalid date stays selected for retyping. A valid date is copied into both
                ' Data and DataReg before the closures list is reloaded, so the registration date
                ' defaults to the operation date.
                If valida = False Then
                    With Data : .Select(0, Len(.Text)) : End With
                    Data.Focus()
                Else
                    Data.Text = Val_Data
                    DataReg.Text = Val_Data
                    CaricaChiusure()
                    DataReg.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' C_Contatto is the contact used by CaricaChiusure, so the list is reloaded right after it
        ' changes.
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        CaricaChiusure()
        Data.Focus()
    End Sub
    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    Private Sub DataCombo2_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = Keys.Enter Then
            ' Enter reloads the list only when a contact has already been chosen. Otherwise the
            ' key is ignored.
            If Not IsNothing.IsNt(C_Contatto) = True Then
                CaricaChiusure()
                Data.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim i As String = DataGrid1.Columns(e.ColumnIndex).Name
        Select Case LCase(i)
            Case "spunta"
                ' Only clicks in the spunta column do anything. ControllaCheckCell returns the
                ' cell's tick value for the current row.
                Dim val As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                ' The tick is keyed by the row's idtransazione. It is written immediately to
                ' NomeTabella, which is the table the closing buttons query for ticked rows.
                N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

                sql = "update " & NomeTabella & " set spunta = " & val
                sql = sql & vbCrLf & "  where idtransazione = " & N_riga
                EseguiSqlComm(sql)
                Ridimensiona()
        End Select
    End Sub
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' Every key release saves the scroll position and the current row into the same shared
        ' values the other handlers use.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If
    End Sub
    Private Sub Datareg_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataReg.Enter
        ' An empty registration date defaults to today's date. It is then fully selected so that
        ' typing replaces it.
        If IsNothing.IsNt(DataReg.Text) Then DataReg.Text = Today
        With DataReg
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
