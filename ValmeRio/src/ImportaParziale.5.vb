' Keeps the send dates of remote sites in step between a synchronisation database and the local
' one, and fills two grids from per-machine work tables: budget projects in DataGrid1 and dated
' transactions in DataGridD. AggornaDataSynchro walks the synchronisation rows through the shared
' recordset rrcd0 and pushes each later date onto the matching local row. Ridimensiona reads
' TempNomiBudget with the NomePc suffix through cs, binds the result to DataGrid1 via Elenco, then
' colours, labels, formats and hides columns by position, so the order of its SELECT list fixes
' every index used afterwards. RidimensionaDT does the same for TempDatePD through cs1 and
' CommandD. Both build their query in the shared sql variable, which their error handlers also
' log, and each work table must already exist for this machine before its routine runs.
Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    ''' <summary>
    ''' Created from cs by the budget-grid routines and disposed once its reader has been loaded
    ''' into Elenco, so it never holds an open reader between calls.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand
    ''' <summary>
    ''' Used only by RidimensionaDT, created from cs1 and disposed right after its reader is loaded.
    ''' </summary>
    Dim CommandD As SqlClient.SqlCommand
    ''' <summary>
    ''' Each refresh assigns a new table, and because the field is declared WithEvents, any handler
    ''' declared with Handles Elenco moves to the new table on assignment.
    ''' </summary>
    Public WithEvents Elenco As DataTable
#End Region
    ''' <summary>
    ''' Only RidimensionaOLd writes the query text here; Ridimensiona leaves it as it was.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    ''' <summary>
    ''' For every site above 1, any missing send date on either side is first set to the balance
    ''' date, and the local date is then raised to the synchronisation date when it is earlier. A
    ''' local date that is later is kept, so the local value ends as the later of the two.
    ''' </summary>
    Private Sub AggornaDataSynchro()
        On Error GoTo Err_
        Dim rrcd1 As ADODB.Recordset
        Dim DataQEsiste As Date
        Dim DataCurrA As Date
        Dim DataOggi As Date

        ' The date from F_DataBilancio fills every null idDataInvio met below, on both databases.
        DataOggi = F_DataBilancio()
        cn_Synchro.Open(StringaSynchro)
        ' rrcd0 is a shared recordset, and a keyset cursor with pessimistic locking lets rows be
        ' changed in place and written back with Update; site 1 is left out by the filter.
        rrcd0.Open("select * from elencosedi where idsede > 1", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False
            If IsDBNull(rrcd0.Fields("idDataInvio").Value) = True Then
                rrcd0.Fields("idDataInvio").Value = DataOggi
            End If
            ' Read after the null fill-in, so this value is always a real date.
            DataQEsiste = rrcd0.Fields("idDataInvio").Value
            rrcd1 = New ADODB.Recordset
            ' The site id is joined straight into the text, and the row is looked up on the local
            ' connection cn rather than on the synchronisation connection.
            rrcd1.Open("select * from elencosedi where idsede =" & rrcd0.Fields("idsede").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A site missing locally only has its synchro row updated.
            If Not rrcd1.EOF Then
                If IsDBNull(rrcd1.Fields("idDataInvio").Value) = True Then
                    rrcd1.Fields("idDataInvio").Value = DataOggi
                End If
                DataCurrA = rrcd1.Fields("idDataInvio").Value
                ' Example: a local date two days before the synchronisation date is replaced by
                ' the synchronisation date, while equal or later local dates stay unchanged;
                ' either way Update writes any null fill-in made above.
                If DataCurrA < DataQEsiste Then
                    rrcd1.Fields("idDataInvio").Value = rrcd0.Fields("idDataInvio").Value
                End If
                rrcd1.Update()
            End If
            ' The synchro row is written on every pass, even when no field changed.
            rrcd0.Update()
            ' A new recordset is opened on each pass, so it is closed whether or not a local row
            ' was found.
            rrcd1.Close()
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' A fresh object is left in the shared rrcd0 so the next routine can call Open on it
        ' without finding it already open.
        rrcd0 = New ADODB.Recordset
        cn_Synchro.Close()
        Exit Sub
' Any failing statement shows its message, pending edits are cancelled and the recordsets and
' synchro connection are closed.
Err_:
        MsgBox(Err.Description)
        Resume Chiudi_
Chiudi_:
        ' Errors are ignored from here on, because either recordset may already be closed,
        ' unopened or have no pending edit when the failure happened.
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        rrcd0.CancelUpdate()
        rrcd0.Close()
        rrcd0 = New ADODB.Recordset
        cn_Synchro.Close()
    End Sub


    ''' <summary>
    ''' Rebuilds DataGrid1 from the per-machine budget table, joined to the project and its two
    ''' exchange descriptions. It then sets up every column by index and restores the saved scroll
    ''' and selection. A failing step is reported once and the rest of the setup still runs.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error GoTo ERR_
        Dim Segnalato As Boolean

        ' The trailing numbers give grid indices; the two language columns then take 5 and 6, Curr
        ' 7, Budget through StornoSql1 8 to 13, the two row counts 14 and 15, and ImpIdWhat,
        ' ImpCambi and TP.Id 16 to 18.
        sql = " SELECT  "
        sql += vbCrLf & "  TP.IDAutonumber" '0
        sql += vbCrLf & "       ,Descrizione" '1
        sql += vbCrLf & "       ,TP.SelBudget" '2
        sql += vbCrLf & "       ,TP.FieldPrev " '3
        sql += vbCrLf & "       ,PR.FieldPrev AS FieldPrevHQ" '4
        ' Only the column for the client language is selected from each CambiWhat join, and any
        ' unlisted language falls back to IT, so the column count stays the same for every
        ' language.
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "EN"
                sql += vbCrLf & " , TW.EN"
                sql += vbCrLf & " , CW.EN"
            Case "ES"
                sql += vbCrLf & " , TW.ES"
                sql += vbCrLf & " , CW.ES"
            Case "PO"
                sql += vbCrLf & " , TW.PO"
                sql += vbCrLf & " , CW.PO"
            Case "FR"
                sql += vbCrLf & " , TW.FR"
                sql += vbCrLf & " , CW.FR"
            Case Else
                sql += vbCrLf & " , TW.IT"
                sql += vbCrLf & " , CW.IT"
        End Select
        sql += vbCrLf & "       ,Curr"
        sql += vbCrLf & "       ,Budget"
        sql += vbCrLf & "       ,BudgetSql"
        sql += vbCrLf & " ,AumentiRev1"
        sql += vbCrLf & " ,AumentiSql1"
        sql += vbCrLf & " ,StornoRev1"
        sql += vbCrLf & " ,StornoSql1"
        sql += vbCrLf & " ,RigheImport"
        sql += vbCrLf & " ,RigheHq"
        sql += vbCrLf & "       ,ImpIdWhat"
        sql += vbCrLf & "       ,ImpCambi"
        sql += vbCrLf & "       ,TP.Id"
        ' The NomePc suffix gives each machine its own work table.
        sql = sql & vbCrLf & " From TempNomiBudget" & NomePc & " TP"

        ' Left joins keep work rows that have no matching project or exchange entry; their joined
        ' columns come back null.
        sql += vbCrLf & " LEFT Join Progetti PR on Pr.id=TP.Id"
        sql += vbCrLf & " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        sql += vbCrLf & " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql += vbCrLf & " Order By descrizione"

        Apri_Cs()

        Elenco = New DataTable
        Command = cs.CreateCommand()

        Command.CommandText = sql

        Elenco.Clear()
        ' The rows are copied into Elenco, so the grid no longer needs the connection, which
        ' Cs_close shuts after binding.
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter cell holding the original header.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.Refresh()

        ' Source values are light yellow and output values (6, 9, 11, 13, 15) antique white, so
        ' each source column sits next to its output counterpart.
        DataGrid1.Columns(0).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(1).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(2).DefaultCellStyle.BackColor = Color.LightYellow

        DataGrid1.Columns(3).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(4).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(5).DefaultCellStyle.BackColor = Color.LightYellow

        DataGrid1.Columns(6).DefaultCellStyle.BackColor = Color.AntiqueWhite

        DataGrid1.Columns(7).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(8).DefaultCellStyle.BackColor = Color.LightYellow

        DataGrid1.Columns(9).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(10).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(11).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(12).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(13).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(14).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(15).DefaultCellStyle.BackColor = Color.AntiqueWhite

        DataGrid1.ReadOnly = False
        ' Together these three ranges cover every column, so no cell is editable even though the
        ' grid itself is not read-only; the double click named in the header is the way to act on
        ' a row.
        For i = 0 To 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 2 To 13
            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 14 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(1).Width = 180
        DataGrid1.Columns(7).Width = 40


        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = True

        ' Any language other than EN, ES, PO or FR gets the Italian headers.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(1).HeaderText = "Project -Double Click to Import Budget"
                DataGrid1.Columns(3).HeaderText = "Field On Field is prevalent"
                DataGrid1.Columns(4).HeaderText = "Field in HQ is Prevalent"
                DataGrid1.Columns(5).HeaderText = "Apply Rates In HQ"
                DataGrid1.Columns(6).HeaderText = "Apply Rates Output"

                DataGrid1.Columns(8).HeaderText = "Budget Source"
                DataGrid1.Columns(9).HeaderText = "Budget Output"
                DataGrid1.Columns(10).HeaderText = "Increase Source"
                DataGrid1.Columns(11).HeaderText = "Increase Output"
                DataGrid1.Columns(12).HeaderText = "Decrease Source"
                DataGrid1.Columns(13).HeaderText = "Decrease Output"

                DataGrid1.Columns(14).HeaderText = "Budgets Rows HQ"
                DataGrid1.Columns(15).HeaderText = "Budgets Rows Local"

            Case "ES"
                DataGrid1.Columns(1).HeaderText = "Proyecto - Haga doble clic para importar presupuesto"
                DataGrid1.Columns(3).HeaderText = "Field en Field es predominante"
                DataGrid1.Columns(4).HeaderText = "Field Source es predominante"
                DataGrid1.Columns(5).HeaderText = "Aplicar tarifas Source"
                DataGrid1.Columns(6).HeaderText = "Aplicar tarifas Output"

                DataGrid1.Columns(8).HeaderText = "Presupuesto Source"
                DataGrid1.Columns(9).HeaderText = "Presupuesto Output"
                DataGrid1.Columns(10).HeaderText = "Aumentar Source"
                DataGrid1.Columns(11).HeaderText = "Aumentar Output"
                DataGrid1.Columns(12).HeaderText = "Disminuir Source"
                DataGrid1.Columns(13).HeaderText = "Disminuir Output"

                DataGrid1.Columns(14).HeaderText = "Filas Presupuestos Source"
                DataGrid1.Columns(15).HeaderText = "Filas Presupuestos Output"

            Case "PO"
                DataGrid1.Columns(1).HeaderText = "Projeto - Clique duas vezes para importar orçamento"
                DataGrid1.Columns(3).HeaderText = "Campona Campo é predominante"
                DataGrid1.Columns(4).HeaderText = "Campo na sede é prevalente"
                DataGrid1.Columns(5).HeaderText = "Aplicar taxas no HQ"
                DataGrid1.Columns(6).HeaderText = "Aplicar taxas Output"

                DataGrid1.Columns(8).HeaderText = "Orçamento Source"
                DataGrid1.Columns(9).HeaderText = "Orçamento Output"
                DataGrid1.Columns(10).HeaderText = "Aumentar o controlo Source"
                DataGrid1.Columns(11).HeaderText = "Aumento Output"
                DataGrid1.Columns(12).HeaderText = "Diminuir Source"
                DataGrid1.Columns(13).HeaderText = "Diminuir Output"

                DataGrid1.Columns(14).HeaderText = "Orçamentos Linhas HQ"
                DataGrid1.Columns(15).HeaderText = "Orçamentos Linhas Output"

            Case "FR"
                DataGrid1.Columns(1).HeaderText = "Projet - Double-cliquez pour importer le budget"
                DataGrid1.Columns(3).HeaderText = "Le champ en Champ est prévalent"
                DataGrid1.Columns(4).HeaderText = "Le champ Source est prévalent"
                DataGrid1.Columns(5).HeaderText = "Appliquer les tarifs sur HQ"
                DataGrid1.Columns(6).HeaderText = "Appliquer les tarifs Output"

                DataGrid1.Columns(8).HeaderText = "Budget Sourcee"
                DataGrid1.Columns(9).HeaderText = "Budget Output"
                DataGrid1.Columns(10).HeaderText = "Augmenter Sourcee"
                DataGrid1.Columns(11).HeaderText = "Augmenter Output"
                DataGrid1.Columns(12).HeaderText = "Diminuer Sourcee"
                DataGrid1.Columns(13).HeaderText = "Diminuer Output"

                DataGrid1.Columns(14).HeaderText = "Lignes de budgets au HQ"
                DataGrid1.Columns(15).HeaderText = "Lignes de budgets Output"
            Case Else
                DataGrid1.Columns(1).HeaderText = "Progetto - Fai doppio clic per importare il budget"
                DataGrid1.Columns(3).HeaderText = "Field sul Field è prevalente"
                DataGrid1.Columns(4).HeaderText = "Field in HQ è prevalente"
                DataGrid1.Columns(5).HeaderText = "Tasso  in HQ"
                DataGrid1.Columns(6).HeaderText = "Tasso Presente"

                DataGrid1.Columns(8).HeaderText = "Budget Source"
                DataGrid1.Columns(9).HeaderText = "Budget Output"
                DataGrid1.Columns(10).HeaderText = "Aumenti Source"
                DataGrid1.Columns(11).HeaderText = "Aumenti Output"
                DataGrid1.Columns(12).HeaderText = "Diminuzioni Source"
                DataGrid1.Columns(13).HeaderText = "Diminuzioni Output"

                DataGrid1.Columns(14).HeaderText = "Righe budget HQ"
                DataGrid1.Columns(15).HeaderText = "Righe budget Output"
        End Select

        ' Every language branch sets the same header text.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(2).HeaderText = "Import"

            Case "ES"
                DataGrid1.Columns(2).HeaderText = "Import"
            Case "PO"
                DataGrid1.Columns(2).HeaderText = "Import"
            Case "FR"
                DataGrid1.Columns(2).HeaderText = "Import"

            Case Else
                DataGrid1.Columns(2).HeaderText = "Import"

        End Select
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 120
        DataGrid1.Columns(6).Width = 120
        ' The prevalence and rate columns 3 to 6 get widths but stay hidden.
        For i = 3 To 6
            DataGrid1.Columns(i).Visible = False
        Next
        For i = 8 To 13
            ' Example: with a comma group separator, a budget of 1234.5 shows as 1,234.50.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 14 To 15
            DataGrid1.Columns(i).DefaultCellStyle.Format = "###0"
            DataGrid1.Columns(i).Width = 50
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Hides ImpIdWhat, ImpCambi and TP.Id, plus any column added later to the end of the
        ' SELECT.
        For i = 16 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next

        ' From here on errors are skipped silently, which covers an empty result where row 0 does
        ' not exist.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        Cursor.Current = Cursors.Default
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        Cursor.Current = Cursors.Default

        ' The saved position is used only when it was taken on DataGrid1; the first visible row is
        ' scrolled to PosStart1, default selections are cleared, and row PosDgv1 is selected.
        If IsNt(PosDgv1) = False And PosDaGrid Is DataGrid1 Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        Exit Sub
ERR_:
        ' Segnalato lets only the first failure show a message and save the query text; Resume
        ' Next then continues with the following statement, so later column setup still runs.
        If Not Segnalato Then MsgBox(Err.Description) : SalvaInTxtComando(sql)
        Segnalato = True
        Resume Next
    End Sub
    ''' <summary>
    ''' Loads the whole per-machine budget table without joins, sizes columns from their content and
    ''' labels pairs of revision columns. Every column ends read-only.
    ''' </summary>
    Private Sub RidimensionaOLd()

        Apri_Cs()

        Elenco = New DataTable
        Command = cs.CreateCommand()
        sql = "SELECT  *  from TempNomiBudget" & NomePc & "  order by descrizione"
        Command.CommandText = sql
        ' This is the only routine here that records the query for export.
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())

        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.AutoResizeColumns()
        DataGrid1.AutoResizeRows()
        DataGrid1.Refresh()

        ' The grid and each column are all set read-only.
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(1).HeaderText = "Progetto "

        DataGrid1.Columns(1).Width = 250
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Width = 58

        ' Each local value column is preceded by its HQ counterpart: 4 and 5, then 6 and 7, up to
        ' 14 and 15.
        DataGrid1.Columns(5).HeaderText = "Budget"
        DataGrid1.Columns(4).HeaderText = "HQ"

        DataGrid1.Columns(7).HeaderText = "Rev 1"
        DataGrid1.Columns(6).HeaderText = "Rev HQ"

        DataGrid1.Columns(9).HeaderText = "Rev 2"
        DataGrid1.Columns(8).HeaderText = "Rev HQ"

        DataGrid1.Columns(11).HeaderText = "Rev 3"
        DataGrid1.Columns(10).HeaderText = "Rev HQ"

        DataGrid1.Columns(13).HeaderText = "Rev 4"
        DataGrid1.Columns(12).HeaderText = "Rev HQ"

        DataGrid1.Columns(15).HeaderText = "Rev 5"
        DataGrid1.Columns(14).HeaderText = "Rev HQ"

        ' Only errors after this point are skipped; an earlier failure, such as a missing work
        ' table, leaves the routine and reaches the caller.
        On Error Resume Next

        For i = 4 To 13
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 85
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"


        Next


        On Error Resume Next


        ' Unlike Ridimensiona, this does not check which grid the saved position came from.
        If IsNt(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True

        End If

        Exit Sub
Err_:
        Resume Next
    End Sub
    ''' <summary>
    ''' Fills DataGridD with the transactions of the per-machine date table, with each site's city
    ''' taken from ElencoSedi and ordered by city, source and date. The resulting columns are Source
    ''' 0, Città 1, NumeroTransazione 2 and data 3.
    ''' </summary>
    Private Sub RidimensionaDT()
        On Error Resume Next
        sql = " SELECT"
        sql += vbCrLf & "  Source "
        sql += vbCrLf & " , Città  "
        sql += vbCrLf & " , NumeroTransazione  "
        sql += vbCrLf & " , data " : sql = sql & vbCrLf & " FROM TempDatePD" & NomePc & " AS T"
        ' The left join keeps transactions whose site is not listed; their city is null and sorts
        ' first.
        sql += vbCrLf & " LEFT JOIN ElencoSedi E on E.idSede=T.IdSede"
        sql += vbCrLf & "Order BY"
        sql += vbCrLf & "  Città  "
        sql += vbCrLf & ",  Source "
        sql += vbCrLf & " , data "

        ' Opening cs1 runs while errors are still skipped, so a failed open shows up later, when
        ' the command is built.
        Apri_Cs1()
        On Error GoTo Err_
        Dim Elenco1 As New DataTable
        CommandD = cs1.CreateCommand()
        CommandD.CommandText = sql

        Elenco1.Clear()
        ' The rows are copied into the local table, and cs1 is closed once the grid is bound.
        Elenco1.Load(CommandD.ExecuteReader())
        CommandD.Dispose()
        DataGridD.InitializeLifetimeService()
        Dim bsD As New BindingSource(Elenco1, Nothing)

        DataGridD.ReadOnly = False

        DataGridD.DataSource = bsD

        If DataGridD.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridD.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGridD.AutoResizeColumns()
        DataGridD.RowTemplate.Height = 19
        cs1.Close()

        For i = 2 To 2
            ' The transaction number shows as a whole number with group separators, for example
            ' 12,345 with a comma separator.
            DataGridD.Columns(i).DefaultCellStyle.Format = "#,##0"
            DataGridD.Columns(i).Width = 70
            DataGridD.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 3 To 3
            DataGridD.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        Exit Sub
Err_:
        ' The message is shown and the query saved for every failure here, and Resume Next keeps
        ' the remaining column setup running.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Nothing is done on load, so neither grid is filled just by opening the form.
    ''' </summary>
    Private Sub ImportaParziale_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub
End Class
