''' <summary>
''' Shows, for each report account, the budget of the project's current revision, the balance still
''' left and the actual spending, in a read-only filterable grid. On load the form checks the
''' project with VerificaBudget and, if that passes, calls Ridimensiona_riepilogo. That method
''' builds one SQL query over the TmpRevision table suffixed with NomePc, loads the result into a
''' DataTable and binds it to DataGrid2. Which budget column is used depends on the shared
''' N_revisione value and, outside revisions 1 to 5, on what F_ValutaReport returns for Id_Progetto.
''' Pressing F12 in the grid restores the 19-pixel row height set after loading.
''' </summary>
Friend Class GestioneBudgetVisualizzaSaldi
    Dim i As Double
    Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand

    ''' <summary>
    ''' Holds the text of the query last loaded into DataGrid2. It is set just before the query
    ''' runs.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")


    Private Sub GestioneBudgetVisualizzaSaldi_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Dim Revisione As Integer

        ' When VerificaBudget returns False the grid is never filled, so the form opens empty.
        If VerificaBudget(Id_Progetto) = False Then
            Exit Sub
        End If

        Revisione = FunzioniBudget.Seleziona_revisione(Id_Progetto)
        Call Ridimensiona_riepilogo()
    End Sub

    Public Sub Ridimensiona_riepilogo()

        Dim Tasso, Quotazione As Double
        Dim TabellaTemporanea As DataTable
        Dim Bind As BindingSource

        Tasso = F_TassoBudget(Id_Progetto)
        ' Quotazione is the rate scaled by one million and truncated, so the query divides by a
        ' whole number. Multiplying the stored amount by the same factor makes the result about
        ' amount / Tasso. Example: Tasso 1.25 gives Quotazione 1250000, and a budget of 500
        ' becomes 500 * 1000000 / 1250000 = 400.
        Quotazione = Int(Tasso * 1000000)
        sql = "Select "
        sql = sql & vbCrLf & " Contoreport,"


        ' N_revisione 1 to 5 picks the matching BudgetRevised column. Any other value falls back
        ' to the approved or the proposal budget.
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & " Cast(((BudgetRevised1 * 1000000) /" & Quotazione
                sql = sql & vbCrLf & ") as decimal(18,2)) as Budget, "
            Case 2
                sql = sql & vbCrLf & " Cast(((BudgetRevised2 * 1000000) /" & Quotazione
                sql = sql & vbCrLf & ") as decimal(18,2)) as Budget, "
            Case 3
                sql = sql & vbCrLf & " Cast(((BudgetRevised3 * 1000000) /" & Quotazione
                sql = sql & vbCrLf & ") as decimal(18,2)) as Budget, "
            Case 4
                sql = sql & vbCrLf & " Cast(((BudgetRevised4 * 1000000) /" & Quotazione
                sql = sql & vbCrLf & ")  as decimal(18,2))as Budget, "
            Case 5
                sql = sql & vbCrLf & " Cast (((BudgetRevised5 * 1000000) /" & Quotazione
                sql = sql & vbCrLf & ")  as decimal(18,2))as Budget, "
            Case Else
                ' For code 1001 the approved budget is taken as stored, with no conversion by the
                ' rate. Otherwise the proposal is converted the same way as the revisions.
                If F_ValutaReport(Id_Progetto) = 1001 Then
                    sql = sql & vbCrLf & " Cast((budgetapproved) as decimal(18,2)) as budget ,"
                Else
                    sql = sql & vbCrLf & " Cast (((BudgetProposal * 1000000) /" & Quotazione
                    sql = sql & vbCrLf & ") as decimal(18,2)) as Budget, "
                End If

        End Select

        sql = sql & vbCrLf & " Cast (("

        ' The same budget expression is rebuilt here so that Differenza is the converted budget
        ' minus the twelve budget_1_n and budget_2_n columns, which are subtracted without
        ' conversion.
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & " ((BudgetRevised1 * 1000000) /" & Quotazione
            Case 2
                sql = sql & vbCrLf & " ((BudgetRevised2 * 1000000) /" & Quotazione
            Case 3
                sql = sql & vbCrLf & " ((BudgetRevised3 * 1000000) /" & Quotazione
            Case 4
                sql = sql & vbCrLf & "  ((BudgetRevised4 * 1000000) /" & Quotazione
            Case 5
                sql = sql & vbCrLf & " ((BudgetRevised5 * 1000000) /" & Quotazione
            Case Else
                If F_ValutaReport(Id_Progetto) = 1001 Then
                    sql = sql & vbCrLf & " (budgetapproved"
                Else
                    sql = sql & vbCrLf & " ((BudgetProposal * 1000000) /" & Quotazione
                End If
        End Select

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "-(budget_1_1"
        sql = sql & vbCrLf & "+budget_2_1"
        sql = sql & vbCrLf & "+budget_1_2"
        sql = sql & vbCrLf & "+budget_2_2"
        sql = sql & vbCrLf & "+budget_1_3"
        sql = sql & vbCrLf & "+budget_2_3"
        sql = sql & vbCrLf & "+budget_1_4"
        sql = sql & vbCrLf & "+budget_2_4"
        sql = sql & vbCrLf & "+budget_1_5"
        sql = sql & vbCrLf & "+budget_2_5"
        sql = sql & vbCrLf & "+budget_1_6"
        sql = sql & vbCrLf & "+budget_2_6)"


        sql = sql & vbCrLf & ")  as decimal(18,2)) as Differenza"

        ' Spese is a correlated subquery. For each row it sums deposits minus withdrawals in
        ' partitadoppia for that row's idconto within the current project.
        sql = sql & vbCrLf & ",  Cast( (Select sum (Eurodepositi-europrelievi) as exp1 from partitadoppia "
        sql = sql & vbCrLf & " where partitadoppia.idconto = TmpRevision" & NomePc & ".idconto "
        sql = sql & vbCrLf & " and idprogetto = " & Id_Progetto & ")  as decimal(18,2)) as Spese "
        sql = sql & vbCrLf & " from TmpRevision" & NomePc

        sql = sql & vbCrLf & " order by contoreport"

        ' From here on, errors show a message box and execution resumes at the statement after the
        ' failing one, so a failed query still reaches the grid setup below.
        On Error GoTo errore

        Call Apri_Cs()

        Dim MyData As SqlClient.SqlDataReader

        TabellaTemporanea = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql

        StringaExportDataGrid2 = Command.CommandText

        TabellaTemporanea.Clear()

        MyData = Command.ExecuteReader
        TabellaTemporanea.Load(MyData)

        Command.Dispose()

        DataGrid2.InitializeLifetimeService()

        Bind = New BindingSource(TabellaTemporanea, Nothing)

        ' The grid stays editable while binding and header replacement take place, and is locked
        ' again once the data is shown.
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = Bind

        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell built from the original
                ' one.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If


        DataGrid2.RowTemplate.Height = 19

        Call Cs_close(cs, Command)

        DataGrid2.ReadOnly = True


        ' From here errors are ignored, so if fewer than four columns came back, the missing
        ' widths and formats are skipped. Columns 0 to 3 are Contoreport, Budget, Differenza and
        ' Spese, in query order.
        On Error Resume Next
        DataGrid2.Columns(0).Width = 100
        DataGrid2.Columns(1).Width = 100
        DataGrid2.Columns(2).Width = 100
        DataGrid2.Columns(3).Width = 100
        DataGrid2.Columns(1).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(2).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(3).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(3).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Exit Sub

errore:

        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        ' F12 sets the template and every existing row back to the 19-pixel height applied after
        ' loading, undoing any manual resizing.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub


End Class
