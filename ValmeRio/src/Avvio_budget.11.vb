' Handles the events of a budget start form: it builds account and budget views for a chosen date
' and site, sets or recomputes the Chiuso flag of projects, refills account budgets from
' per-project budget tables, imports an Excel file through a per-machine temporary table, and
' exports grid contents to Excel through the clipboard. The handlers share module-level state: the
' sql string, the connection cn, the recordsets rrcd0, rrcd1 and rrcd5, the site C_Sede, the
' project Id_Progetto, and the saved grid positions PosStart1 and PosDgv1, which are recorded
' before a grid is reloaded. Each navigation handler loads another form and then hides this one.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Asks for a date and, once it is valid, builds the account and budget view for that date's
    ''' year and the current site.
    ''' </summary>
    Private Sub Button14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button14.Click
        On Error Resume Next

        Dim Data1 As Date = Today
        Dim Campo As String
        Dim CheckData As Boolean

Rivedi:
        ' The prompt offers today as its default; an empty or cancelled answer fails IsNt and
        ' leaves the handler.
        Campo = InputBox(S_ScegliData, S_ScegliData, Data1)

        If IsNt(Campo) Then
            Exit Sub
        End If
        Formatta_data(Campo, CheckData)
        ' The conversion runs before the validity check; under On Error Resume Next a failed
        ' conversion is skipped and the loop simply prompts again.
        DataTemp = CDate(Campo)
        If CheckData = False Then
            GoTo Rivedi
        End If

        ' A null site is turned into 0 before the call.
        If IsDBNull(C_Sede) Then
            C_Sede = 0
        End If
        CreaVistaContiEBudget(Year(DataTemp), DataTemp, C_Sede)

    End Sub


    Private Sub Button15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button15.Click
        Call LoadForm("Gestione_AnalisiSAL")
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Entering the first tab reloads its grid.
    ''' </summary>
    Private Sub TabPage1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage1.Enter
        Call RidimensionaBLDupl()
    End Sub


    ''' <summary>
    ''' Clicking the Chiuso cell of a project row writes the new checkbox state to that project.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        ' The row whose id is 10000001 is never edited; the same id is also left out by the
        ' CercaBudgetZero view.
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value = 10000001 Then
            Exit Sub
        End If
        Dim NomeCol As String = DataGrid1.Columns(eventArgs.ColumnIndex).Name

        Select Case NomeCol


            Case "Chiuso"
                ' ControllaCheckCell gives the value written into progetti.Chiuso.
                Dim Prog1 As Integer = ControllaCheckCell(DataGrid1, eventArgs.ColumnIndex)

                ' Scroll position and current row are saved before Ridimensiona reloads the grid.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index

                sql = "update progetti set Chiuso = " & CStr(Prog1)
                sql = sql & vbCrLf & " where id = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value

                EseguiSqlComm(sql)

                On Error Resume Next
                Call Ridimensiona()
        End Select


    End Sub


    ''' <summary>
    ''' Double-clicking a row makes its ID the current project and opens the project form; rows with
    ''' no ID do nothing.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsNt((DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value)) Then

            Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
            ' DcProg1 shows the short title looked up in progetti for the chosen ID.
            DcProg1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            Call LoadForm("project")
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub


    Private Sub DataGrid1_KeyUp1(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        ' The position is saved on every key release, not only on F12.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If eventArgs.KeyCode = Keys.F12 Then


            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.ReadOnly = False
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            DataGrid1.RowTemplate.ReadOnly = True

        End If
    End Sub


    ''' <summary>
    ''' Rewrites FirstBudget and Revisions in conti for open projects whose accounts total zero,
    ''' taking the values from each project's own budget table.
    ''' </summary>
    Private Sub AggiornaContiValoreBudgetLocale()

        On Error Resume Next
        ' With the Errore handler resuming at the next line, every failing statement is skipped
        ' and the loop goes on.
        On Error GoTo Errore


        Dim TableBudget As String
        Dim prop As Double
        Dim Pb2 As Double
        Dim YearSys, YearBl As Short

        ' CREATE VIEW fails when the view already exists; the error is skipped and the existing
        ' view is used.
        sql = "CREATE VIEW CercaBudgetZero AS ("
        sql = sql & vbCrLf & "Select IdProgetto"
        sql = sql & vbCrLf & "FROM       conti"
        sql = sql & vbCrLf & "GROUP BY IdProgetto"
        sql = sql & vbCrLf & "HAVING      (SUM(FirstBudget + Revisions) = 0) AND (IdProgetto > 10000001)"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        ' These three steps leave YearBl equal to the current year, whatever the balance date is.
        YearBl = Year(F_DataBilancio())
        YearSys = Year(Today) - YearBl
        YearBl = YearBl + YearSys
        sql = "select * from progetti "
        sql = sql & vbCrLf & " where (progetti.chiuso = 0 or progetti.chiuso is null) "
        sql = sql & vbCrLf & " AND EXISTS (Select idprogetto from CercaBudgetZero where idprogetto=Progetti.id)"
        sql = sql & vbCrLf & "order by titolobreve,Id"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do Until rrcd0.EOF

            ' F_TabBudget returns the name of the project's budget table, which is opened only
            ' when VerificaBudgetNome accepts it.
            TableBudget = F_TabBudget(rrcd0.Fields("id").Value)
            If VerificaBudgetNome(TableBudget) Then

                rrcd5.Open(TableBudget, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Pb2 = 0
                prop = 0
                If Not rrcd5.EOF Then
                    ' Moving to the last record fills RecordCount; Pb2 is the progress per row, so
                    ' a Maximum of 100 over 40 rows gives 2.5 per row.
                    rrcd5.MoveLast()
                    ProgressBar1.Visible = True
                    Pb2 = ProgressBar1.Maximum / rrcd5.RecordCount
                    rrcd5.MoveFirst()
                End If

                Do Until rrcd5.EOF

                    sql = "select * from conti where idconto = " & rrcd5.Fields("idconto").Value
                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd1.EOF Then
                        ' Both fields are reset first, so null budget fields contribute nothing
                        ' instead of keeping old values.
                        rrcd1.Fields("Revisions").Value = 0
                        rrcd1.Fields("FirstBudget").Value = 0

                        If Not IsDBNull(rrcd5.Fields("BudgetApproved").Value) Then rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetApproved").Value
                        ' For projects whose IdValutaReport is above 1001, a non-null
                        ' BudgetProposal replaces BudgetApproved as FirstBudget.
                        If rrcd0.Fields("IdValutaReport").Value > 1001 Then
                            If Not IsDBNull(rrcd5.Fields("BudgetProposal").Value) Then rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetProposal").Value
                        End If
                        ' Revisions is the sum of the non-null Revision1 to Revision5; for example
                        ' 100, null and 50 in the first three give 150.
                        If Not IsDBNull(rrcd5.Fields("Revision1").Value) Then rrcd1.Fields("Revisions").Value = rrcd5.Fields("Revision1").Value
                        If Not IsDBNull(rrcd5.Fields("Revision2").Value) Then rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision2").Value
                        If Not IsDBNull(rrcd5.Fields("Revision3").Value) Then rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision3").Value
                        If Not IsDBNull(rrcd5.Fields("Revision4").Value) Then rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision4").Value
                        If Not IsDBNull(rrcd5.Fields("Revision5").Value) Then rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision5").Value

                        rrcd1.Update()
                    End If
                    rrcd1.Close()
                    prop = prop + Pb2
                    ' The running total is capped at Maximum, because rounding in the accumulated
                    ' steps could push it past the bar's range.
                    If prop > ProgressBar1.Maximum Then
                        prop = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = CInt(prop)
                    Me.Refresh()
                    rrcd5.MoveNext()
                Loop

                rrcd5.Close()
            End If
            rrcd0.MoveNext()
        Loop


        rrcd0.Close()
        ' After the loop, every null SpesoEuro in conti becomes 0, not only those of the projects
        ' processed.
        sql = "update conti Set SpesoEuro =0 where SpesoEuro IS NULL"
        cn.Execute(sql)
        Exit Sub

Errore:
        Resume Next


    End Sub

    ''' <summary>
    ''' The chosen site's value goes into C_Sede, which Button14 passes to the view builder.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

    End Sub

    Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
        ' Delete clears the site, setting C_Sede back to 0.
        If eventArgs.KeyCode = Keys.Delete Then
            C_Sede = 0
            DCSede.Text = ""
        End If
    End Sub

    Private Sub Button21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button21.Click

        ' A current project must be set, for example by double-clicking a row, before the budget
        ' form can open.
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If
        Call LoadForm("Gestione_budgetAICS")
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Imports an Excel file into a temporary table named after this computer, then opens the
    ''' import form.
    ''' </summary>
    Private Sub Button22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button22.Click

        Dim Namefile1 As String = ""

        ' Without a computer name the table name cannot be built, so nothing happens.
        If IsNt(NomePc) Then
            Exit Sub
        End If

        On Error Resume Next

        ' The table is dropped and created again so each import starts empty; the drop error when
        ' no table exists is skipped.
        sql = "DROP TABLE [tempAics" & NomePc & "] "

        EseguiSqlComm(sql)

        sql = "CREATE TABLE [tempAics" & NomePc & "] ("
        sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [BItem] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [CDirettoA] nvarchar (20) NULL, "
        sql = sql & vbCrLf & " [Quant] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [Price] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [Budget] Decimal (18,2)  NULL,"
        ' Twenty numeric columns, Res1 to Res20, are added by the loop.
        For i = 1 To 20
            sql = sql & vbCrLf & " [Res" & i & "] Decimal (18,2)  NULL,"
        Next
        sql = sql & vbCrLf & " [OtherRes] Decimal (18,2)  NULL,"
        sql = sql & vbCrLf & " [IdConto] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [CDiretto] Bit  NULL"
        sql = sql & vbCrLf & " )"

        EseguiSqlComm(sql)


        ' ApriFileExcel returns the chosen path in Namefile1; if no file is chosen the handler
        ' stops.
        If ApriFileExcel(OpenFileDialog1, Namefile1) = True Then
            Err.Clear()
            ImportaAics(Namefile1)
            ' ImportaAics raises its error here; the message is shown and the form is not opened.
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                Exit Sub
            End If
        Else
            Exit Sub
        End If


        ' The import form is opened only after an import that raised no error.
        Call LoadForm("ImportAics")
        Me.Hide()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Recomputes Chiuso for all projects against the balance date given by F_DataBilancio.
    ''' </summary>
    Private Sub Button23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button23.Click

        On Error Resume Next

        ' First reopens projects extended past the balance date or having a Partitadoppia
        ' transaction after it.
        sql = "Update Progetti set Chiuso =0 "
        sql = sql & vbCrLf & " Where IdDateProroga >" & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & " OR EXISTS (Select IdProgettoRendiconto "
        sql = sql & vbCrLf & "              From Partitadoppia "
        sql = sql & vbCrLf & "              Where"
        sql = sql & vbCrLf & "              (DataTransazione >" & StringaData(F_DataBilancio()) & ")"
        sql = sql & vbCrLf & "              And IdProgettorendiconto = Progetti.id)"

        cn.Execute(sql)
        ' Then closes those extended no later than the balance date with no later transaction; a
        ' null IdDateProroga with no later transaction satisfies neither statement and keeps its
        ' flag.
        sql = "Update Progetti set Chiuso =1 "
        sql = sql & vbCrLf & " Where IdDateProroga <=" & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & " AND NOT EXISTS (Select IdProgettoRendiconto "
        sql = sql & vbCrLf & "              From Partitadoppia "
        sql = sql & vbCrLf & "              Where"
        sql = sql & vbCrLf & "              (DataTransazione >" & StringaData(F_DataBilancio()) & ")"
        sql = sql & vbCrLf & "              And IdProgettorendiconto = Progetti.id)"


        cn.Execute(sql)
        Call Ridimensiona()

    End Sub

    ''' <summary>
    ''' Fills the missing-budgets grid and pastes it into the ExpForm sheet of a temporary workbook,
    ''' saved as Budgets_Missing.
    ''' </summary>
    Private Sub Button18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button18.Click

        Call RidimensionaBMissing()


        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGridView2.SelectAll()

        ' The grid goes to Excel through the clipboard, pasted at A1.
        Clipboard.SetDataObject(DataGridView2.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()


        ' A fixed row height is set first, then columns and rows are auto-fitted to the pasted
        ' content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()


        xlSheet.Columns("A:A").Select()


        ' Column A is deleted and the remaining cells shift left.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        SalvaXls("Budgets_Missing")

    End Sub

    ''' <summary>
    ''' Exports the wrong-titles grid the same way, stopping when it has no rows.
    ''' </summary>
    Private Sub Button24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button24.Click
        On Error Resume Next
        Call RidimensionaTilesMissing()
        If DataGridView3 Is Nothing Then Exit Sub
        If DataGridView3.Rows.Count <= 0 Then Exit Sub

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGridView3.SelectAll()

        Clipboard.SetDataObject(DataGridView3.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()


        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()


        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        SalvaXls("Wrong_BlinesTitles")

    End Sub


    ''' <summary>
    ''' When the wrong-titles grid has rows, RecuperaTitles runs and the grid is reloaded to show
    ''' what is left.
    ''' </summary>
    Private Sub Button26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button26.Click
        Call RidimensionaTilesMissing()
        If DataGridView3 Is Nothing Then Exit Sub
        If DataGridView3.Rows.Count <= 0 Then Exit Sub

        Call RecuperaTitles()
        Call RidimensionaTilesMissing()
    End Sub

    Private Sub Button20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button20.Click
        ' The analysis form depends on whether Nome_Azienda matches the Like pattern.
        If Nome_Azienda Like "*EVDAREX*" Then
            Call LoadForm("AnalisiChiusureFE")
        Else
            Call LoadForm("Gestione_AnalisiONG")
        End If

        Me.Hide()

    End Sub

End Class
