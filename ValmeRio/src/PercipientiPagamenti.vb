' Lets a user pick payee (percipienti) balances still owed and post their payment from a chosen
' bank account. Azzera_reg rebuilds a per-workstation work table, tmpStampaPercipienti plus
' NomePC, with one row per PercipientiTesta head whose net amount minus payments is positive, and
' Ridimensiona binds that table to DataGrid1. DataGrid2 shows the past payments of the head on the
' current row. Rows are toggled through PagamentoSiNo by double-click, Ctrl+S or a click on that
' column, and an amount typed in ImportoPagamento replaces the selected row's amount and marks it.
' Command1_Click checks both dates and the bank, Registra_PrimaNota writes partitadoppia,
' PercipientiIrpef, PercipientiTesta and PercipientiTestaPagamento rows for the marked rows, and
' Azzera_reg then rebuilds the list. The fields sql, N_riga, C_IdConto, PosDgv1 and PosStart1 are
' shared by the handlers, so the order in which they are set matters.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Friend Class PercipientiPagamenti
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Command that fills DataGrid2 in Ridimensiona_riepilogo; each call replaces it with a new
    ''' command from cs.CreateCommand and disposes it once the rows are loaded.
    ''' </summary>
    Dim Command02 As New System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Current row and first displayed row of DataGrid2, saved by DataGrid2_Click.
    ''' </summary>
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Holds the text of the last query used to fill DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Command that fills DataGrid1 in Ridimensiona, created and disposed the same way as
    ''' Command02.
    ''' </summary>
    Dim Command01 As New System.Data.SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the current DataGrid1 row, saved before each rebuild so that Ridimensiona can
    ''' select that row again afterwards.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' First displayed row of DataGrid1, saved with PosDgv1 and written back at the end of
    ''' Ridimensiona so the grid reopens at the same scroll position.
    ''' </summary>
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim Val_Data As String
    Dim Val_data1 As Date
    Dim tuttibi As String
    Dim valore_1 As String
    ''' <summary>
    ''' One SQL buffer shared by every method. PercipientiPagamenti_Renamed reaches
    ''' Ridimensiona_riepilogo, which overwrites it, so the handlers build their update statement
    ''' only after that call returns.
    ''' </summary>
    Dim sql As String
    Dim SaveText As String
    Dim Valore As String
    Dim tblinput4 As String
    ''' <summary>
    ''' Amount text from ImportoPagamento, passed through ControllaVirgola before FormatNumber turns
    ''' it into a two-decimal value.
    ''' </summary>
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Bank account id chosen in DCBItem. Command1_Click refuses to post without it, and
    ''' Registra_PrimaNota uses it as the account of the bank ledger line and of each
    ''' PercipientiTestaPagamento row.
    ''' </summary>
    Dim C_IdConto As Double
    Dim C_IdGruppo As Double

    Dim posizione_datagrid1 As Double
    ''' <summary>
    ''' idAutonumber of the work-table row picked last. It is the key of every per-row update, and
    ''' ImportoPagamento_KeyPress clears it after use.
    ''' </summary>
    Dim N_riga As Double

    ''' <summary>
    ''' Stores the chosen account. Load fills the list through CaricaCB with NomeConto as the text
    ''' and idconto as the value, so SelectedValue is the account id and is converted with CDbl.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        C_IdConto = CDbl(DCBItem.SelectedValue)
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        DataGrid1.Focus()
    End Sub
    Private Sub DCBItem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
        ' Selects the whole text on entry so that typing replaces it.
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Enter (13) or Tab (9) moves on to the grid, but only once an account has been stored in
        ' C_IdConto.
        If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then
            If IsNt(C_IdConto) Then Exit Sub
            DataGrid1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The checks run in a fixed order: payment date, report date, DataDefinitivaLeggi on the
    ''' payment date, bank account, then ControllaDate on the range from payment date to report date
    ''' and on the payment date alone. The first failing check shows a message and leaves, so
    ''' nothing is written unless every check passes.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' If no row is current, the next line raises an error that is ignored, and PosDgv1 keeps
        ' the 0 set here.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsDate(Iddata.Text) Then
            MsgBox(S_EnterDate)
            Iddata.Focus()
            Exit Sub
        End If

        If Not IsDate(Data_report.Text) Then
            MsgBox(S_EnterDate)
            Data_report.Focus()
            Exit Sub
        End If

        If Not DataDefinitivaLeggi(CDate(Iddata.Text)) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)

            Iddata.Focus()
            Exit Sub
        End If

        If IsNt(C_IdConto) Then
            MsgBox(S_MancaConto, MsgBoxStyle.Exclamation)
            DCBItem.Focus()
            Exit Sub
        End If

        ' 10000001 is the same constant that Registra_PrimaNota writes into idprogetto on each
        ' ledger line, checked with the global site.
        If Not ControllaDate(CDate(Iddata.Text), CDate(Data_report.Text), 10000001, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If

        If Not ControllaDate(CDate(Iddata.Text), CDate(Iddata.Text), 10000001, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If

        Cursor = Cursors.AppStarting

        ' Posts every marked row. The cursor shows busy while it runs.
        Registra_PrimaNota()

        Call Close_rrcd()

        Cursor = Cursors.Default


        ' Rebuilds the work table from PercipientiTesta after posting, so heads whose balance has
        ' reached zero leave the list.
        Azzera_reg()
    End Sub
    ''' <summary>
    ''' Rebuilds the work table from scratch and then refreshes DataGrid1. The steps are: NULL
    ''' payments set to 0, drop and recreate the table, empty it, insert one row per open head,
    ''' negate the gross amount on Credito rows, and call Ridimensiona. Every error is ignored, so a
    ''' failed step does not stop the later ones.
    ''' </summary>
    Private Sub Azzera_reg()

        On Error Resume Next

        ' Without this, nettoinPercipienti minus a NULL AccontiPagamenti is NULL and the HAVING
        ' test drops the head. With netto 500 and acconti NULL the head is missing; after the
        ' update, 500 - 0 = 500 and it is listed.
        sql = "update percipientitesta set AccontiPagamenti = 0 where AccontiPagamenti is null"
        EseguiSqlComm(sql)

        ' The name carries NomePC, so each workstation has its own table. Under On Error Resume
        ' Next the drop's error is ignored when the table does not exist yet.
        sql = "drop TABLE [tmpStampaPercipienti" & NomePC & "] "
        EseguiSqlComm(sql)


        sql = "CREATE TABLE [tmpStampaPercipienti" & NomePC & "] ("

        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [Debito_Credito] nvarchar (7) NULL,"

        sql = sql & vbCrLf & " [DataPercipienti] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Datareport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataFattura] smalldatetime NULL,"
        sql = sql & vbCrLf & " [NumeroFattura] nvarchar (15) NULL,"


        sql = sql & vbCrLf & " [DataPagamento] smalldatetime NULL,"

        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [SaldoPercipienti] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [PercipientiTesta_IdPercipienti] int NULL,"
        sql = sql & vbCrLf & " [IdPercipienti] int NULL,"
        sql = sql & vbCrLf & " [ImportoLordo] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ImportoIrpef]  decimal(18,2)  NULL,"
        ' Each new row starts with PagamentoSiNo = 0, so nothing is marked for payment until the
        ' user marks it.
        sql = sql & vbCrLf & " [PagamentoSiNo] bit NOT NULL default 0,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [Debito_CreditoConguaglio] nvarchar (7) NULL,"
        ' Identity key of the row. The grid exposes it as IdAutonumber, and the handlers copy it
        ' into N_riga.
        sql = sql & vbCrLf & " [idAutonumber] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " )"

        EseguiSqlComm(sql)


        ' Empties the table even when the drop failed and the create then failed because the table
        ' was still there.
        EseguiSqlComm("delete from tmpStampaPercipienti" & NomePC)

        TblInput = "INSERT INTO "
        TblInput = TblInput & " tmpStampaPercipienti" & NomePC
        TblInput = TblInput & " ( "
        TblInput = TblInput & " PercipientiTesta.IDContatto, "
        TblInput = TblInput & " Debito_Credito, "
        TblInput = TblInput & " Debito_CreditoConguaglio, "

        TblInput = TblInput & " DataPercipienti, "
        TblInput = TblInput & " DataReport, "
        TblInput = TblInput & " DataFattura, "
        TblInput = TblInput & " Numerofattura, "

        TblInput = TblInput & " DataPagamento, "
        TblInput = TblInput & " IdValuta, "
        TblInput = TblInput & " NumeroTransazione, "
        TblInput = TblInput & " SaldoPercipienti, "
        TblInput = TblInput & " PercipientiTesta_idPercipienti, "
        TblInput = TblInput & " idPercipienti, "
        TblInput = TblInput & " ImportoLordo, "
        TblInput = TblInput & " ImportoIrpef, "
        TblInput = TblInput & " IdProgetto "
        TblInput = TblInput & " )"
        TblInput = TblInput & " SELECT "
        TblInput = TblInput & " PercipientiTesta.IDContatto, "
        TblInput = TblInput & " PercipientiTesta.Debito_Credito, "
        ' Debito_CreditoConguaglio is filled with an empty string on every row.
        TblInput = TblInput & " '',"

        TblInput = TblInput & " PercipientiTesta.DataPercipienti, "
        TblInput = TblInput & " PercipientiTesta.DataReport, "
        TblInput = TblInput & " PercipientiTesta.DataFattura, "
        TblInput = TblInput & " PercipientiTesta.Numerofattura, "

        TblInput = TblInput & " PercipientiTesta.DataPagamento, "
        TblInput = TblInput & " PercipientiTesta.IdValuta, "
        TblInput = TblInput & " PercipientiTesta.NumeroTransazione, "
        ' Remaining balance of the head. With nettoinPercipienti 1000 and AccontiPagamenti 400 it
        ' is 600, and that is the amount Registra_PrimaNota pays and adds to AccontiPagamenti.
        TblInput = TblInput & " (PercipientiTesta.nettoinPercipienti-PercipientiTesta.AccontiPagamenti) AS SaldoPercipienti,"
        TblInput = TblInput & " PercipientiTesta.idPercipienti AS PercipientiTesta_idPercipienti, "
        TblInput = TblInput & " PercipientiDettaglio.idPercipienti, "
        ' The joins to detail and withholding rows repeat the head row, so the gross amount is
        ' taken from a correlated subquery over all PercipientiDettaglio rows of the head rather
        ' than from a SUM over the join. It is deposits minus withdrawals.
        TblInput = TblInput & " (select sum(D.eurodepositi-D.europrelievi) from PercipientiDettaglio as D "
        TblInput = TblInput & " where D.idPercipienti = PercipientiTesta.idPercipienti), "

        ' Withholding total of the head, Avere minus Dare. SUM skips rows where either side is
        ' NULL, and that is why Load sets NULL amounts in PercipientiIrpef to 0.
        TblInput = TblInput & " (select  "
        TblInput = TblInput & " sum(ImportoAvere-importodare) from percipientiIrpef "
        TblInput = TblInput & " where Percipientiirpef.idPercipienti = PercipientiTesta.idPercipienti), "

        TblInput = TblInput & " PercipientiTesta.IdProgetto"
        TblInput = TblInput & " FROM PercipientiTesta "
        TblInput = TblInput & " left JOIN PercipientiDettaglio "
        TblInput = TblInput & " ON  PercipientiTesta.idPercipienti = PercipientiDettaglio.idPercipienti"

        TblInput = TblInput & " left JOIN Percipientiirpef "
        TblInput = TblInput & " ON  PercipientiTesta.idPercipienti = Percipientiirpef.idPercipienti"
        ' The GROUP BY folds the duplicated joined rows back into one row per head, because
        ' PercipientiDettaglio.idPercipienti is either the head id or NULL.
        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " PercipientiTesta.IDContatto, "
        TblInput = TblInput & " PercipientiTesta.Debito_Credito, "
        TblInput = TblInput & " Debito_CreditoConguaglio,"
        TblInput = TblInput & " PercipientiTesta.DataPercipienti, "
        TblInput = TblInput & " PercipientiTesta.DataPagamento, "
        TblInput = TblInput & " PercipientiTesta.DataReport, "
        TblInput = TblInput & " PercipientiTesta.DataFattura, "
        TblInput = TblInput & " PercipientiTesta.Numerofattura, "
        TblInput = TblInput & " PercipientiTesta.IdValuta, "
        TblInput = TblInput & " PercipientiTesta.NumeroTransazione, "
        TblInput = TblInput & " (PercipientiTesta.nettoinPercipienti-PercipientiTesta.AccontiPagamenti) ,"
        TblInput = TblInput & " PercipientiTesta.idPercipienti , "
        TblInput = TblInput & " PercipientiDettaglio.idPercipienti, "
        TblInput = TblInput & " PercipientiTesta.IdProgetto"
        ' Keeps only heads with a positive balance. A head that is fully paid (0) or overpaid is
        ' not listed.
        TblInput = TblInput & " having "
        TblInput = TblInput & "("
        TblInput = TblInput & " PercipientiTesta.nettoinpercipienti-"
        TblInput = TblInput & " PercipientiTesta.Accontipagamenti)"
        TblInput = TblInput & " >0  "

        EseguiSqlComm(TblInput)

        ' Credito rows get their ImportoLordo negated once, right after the refill. For example,
        ' 250 becomes -250, so summing the gross amount in Registra_PrimaNota nets credits against
        ' debits.
        TblInput = "select * from tmpStampaPercipienti" & NomePC & " where Debito_Credito = 'Credito'"
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no Credito rows the recordset is simply closed.
        If rrcd1.EOF Then
            rrcd1.Close()
        Else
            rrcd1.MoveFirst()
            Do While Not rrcd1.EOF
                rrcd1.Fields("ImportoLordo").Value = rrcd1.Fields("ImportoLordo").Value * -1
                ' The changed value is written back through Cn_rrcd1Update before moving to the
                ' next row.
                Cn_rrcd1Update(rrcd1)
                rrcd1.MoveNext()
            Loop
            rrcd1.Close()
        End If
        On Error Resume Next

        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Releases the shared recordsets through Close_rrcd before closing the form.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Call Close_rrcd()
        Close()
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter

        ' The report date cannot be edited until the payment date is valid, so focus returns to
        ' Iddata.
        If Not IsDate(Iddata.Text) Then
            Iddata.Focus()
            Exit Sub
        End If
        With Data_report

            .Select(0, Len(Data_report.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab the text goes to Formatta_data together with a validity flag. An invalid
    ''' date is reselected and keeps focus. A valid one is written back, and the bank list is
    ''' enabled, shown and focused as the next step.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim SaveDate As String
        Dim Isvaliddata As Boolean


        If KeyAscii = 13 Or KeyAscii = 9 Then

            SaveDate = Data_report.Text
            Call Formatta_data(SaveDate, Isvaliddata)

            If Isvaliddata = False Then

                With Data_report
                    .Select(0, Len(Data_report.Text))
                End With
                Data_report.Focus()
                GoTo EventExitSub

            End If

            Data_report.Text = SaveDate


            DCBItem.Enabled = True
            DCBItem.Visible = True
            DCBItem.TabStop = True
            DCBItem.Focus()
        End If

EventExitSub:
        ' KeyAscii is not changed in this handler, so the key passes on unchanged and Handled
        ' stays false.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Refreshes the payment history in DataGrid2, but only when N_riga is set and the current row
    ''' carries a head id. The callers set N_riga just before calling it.
    ''' </summary>
    Private Sub PercipientiPagamenti_Renamed()


        If IsNt(N_riga) Then Exit Sub

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("PercipientiTesta_IdPercipienti").Value) Then
            Exit Sub
        End If


        On Error Resume Next

        Ridimensiona_riepilogo()


    End Sub
    ''' <summary>
    ''' Lists every PercipientiTestaPagamento row of the head on the current DataGrid1 row, oldest
    ''' payment first, with the contact name and importoPrelievi+europrelievi as the amount.
    ''' Registra_PrimaNota writes importoprelievi as 0, so the amount shown is the euro amount paid.
    ''' </summary>
    Public Sub Ridimensiona_riepilogo()

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub


        ' Saves the DataGrid1 position, because a later Ridimensiona restores it.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        sql = " select"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & vbCrLf & " PercipientiTestaPagamento.Datapagamento as Data,"
        sql = sql & vbCrLf & " (importoPrelievi+europrelievi) as Importo"
        sql = sql & vbCrLf & " from PercipientiTestaPagamento"
        sql = sql & vbCrLf & " inner join Percipientitesta ON Percipientitesta.idPercipienti = PercipientiTestaPagamento.idPercipienti"
        sql = sql & vbCrLf & " inner join contatti ON Percipientitesta.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " where "
        ' The head id is taken straight from the PercipientiTesta_IdPercipienti cell of the
        ' current row.
        sql = sql & vbCrLf & " PercipientiTestaPagamento.IdPercipienti=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("PercipientiTesta_IdPercipienti").Value
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " PercipientiTestaPagamento.Datapagamento"

        ' The reader is loaded fully into the DataTable before Cs_close runs, so the grid does not
        ' depend on the connection staying open.
        Call Apri_Cs()

        Dim dt As New DataTable

        Command02 = cs.CreateCommand
        Command02.CommandText = sql

        StringaExportDataGrid2 = Command02.CommandText

        dt.Clear()
        dt.Load(Command02.ExecuteReader())
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        ' A null data member binds the BindingSource to the DataTable itself.
        Dim bs As BindingSource = New BindingSource(dt, vbNullString)


        ' The grid stays writable while the source and header cells are replaced, and is set to
        ' read-only afterwards.
        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = bs


        If Not DataGrid2.DataSource Is Nothing Then
            For Each Column As DataGridViewColumn In DataGrid2.Columns
                ' Wraps each existing header cell in a DataGridViewAutoFilterColumnHeaderCell and
                ' sets a 10.2-pixel font for the column.
                Column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Column.HeaderCell)
                Column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command02)


        DataGrid2.ReadOnly = True

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next

        ' Indices follow the select list: 0 contact name, 1 payment date, 2 amount.
        DataGrid2.Columns(0).Width = 250

        DataGrid2.Columns(1).Width = 110


        DataGrid2.Columns(2).Width = 120
        ' Two decimals with group separators. For example, 1234.5 shows as 1,234.50 with the
        ' current culture's separators.
        DataGrid2.Columns(2).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Call TraduciFormDataGrid_PercipientiPagamenti()
   End Sub

    ''' <summary>
    ''' Toggles the payment mark of the current row. It reads the row key into N_riga, refreshes
    ''' DataGrid2, flips PagamentoSiNo in the work table and rebuilds DataGrid1 at the saved
    ''' position.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next

        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value


        ' Called before the update text is built, because it rewrites the shared sql field.
        Call PercipientiPagamenti_Renamed()

        ' Cell 11 is PagamentoSiNo in the Ridimensiona column order. A bit value reads as False
        ' when unmarked, so the row is set to 1; otherwise it is set back to 0.
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(11).Value = False Then
            sql = "update tmpstampaPercipienti" & NomePC & " set pagamentosino=1 where idautonumber=" & N_riga
        Else
            sql = "update tmpstampaPercipienti" & NomePC & "  set pagamentosino=0 where idautonumber=" & N_riga
        End If

        EseguiSqlComm(sql)
        On Error Resume Next

        ' Reloads the grid so the new mark shows. PosDgv1 and PosStart1 saved above bring the view
        ' back to the same row.
        Ridimensiona()

        On Error Resume Next

    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index


        ' F12 resets every row, and the template for new rows, to a height of 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else


            On Error Resume Next

            If IsNt(DataGrid1.Rows.Count) Then Exit Sub

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' = binds tighter than And, so this is true only when Control is held and the key is
            ' S. It then toggles the current row the same way a double-click does.
            If eventArgs.Control And eventArgs.KeyCode = Keys.S Then

                On Error Resume Next

                N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value

                Call PercipientiPagamenti_Renamed()

                If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(11).Value = False Then
                    sql = "update tmpstampaPercipienti" & NomePC & " set pagamentosino=1 where idautonumber=" & N_riga
                Else
                    sql = "update tmpstampaPercipienti" & NomePC & "  set pagamentosino=0 where idautonumber=" & N_riga
                End If

                EseguiSqlComm(sql)
                On Error Resume Next

                Call Ridimensiona()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Acts only on a click in the pagamentosino column. The value to store comes from
    ''' ControllaCheckCell, so a click sets the mark rather than flipping it from the grid value.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        Dim passed As Boolean
        Dim NomeCampo As String
        Dim IsvalidData As Boolean
        Dim SaveDate As String
        Dim SaveNumber As Boolean

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        NomeCampo = DataGrid1.Columns(e.ColumnIndex).Name

        If LCase(NomeCampo) = "pagamentosino" Then


            ' The payment date is reformatted, and focus goes back to it if it is invalid. The
            ' mark below is written either way.
            SaveDate = Iddata.Text
            Call Formatta_data(SaveDate, IsvalidData)

            If Not IsvalidData Then
                With Iddata
                    .Select(0, Len(Iddata.Text))
                End With
                Iddata.Focus()
            Else
                Iddata.Text = SaveDate
            End If

            Dim swn As Integer

            swn = ControllaCheckCell(DataGrid1, e.ColumnIndex)


            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
            Call PercipientiPagamenti_Renamed()


            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' swn is stored as the row's new PagamentoSiNo, keyed by the IdAutonumber read into
            ' N_riga.
            sql = "update  tmpstampaPercipienti" & NomePC & " set pagamentosino = " & swn
            sql = sql & vbCrLf & " where   idautonumber=" & N_riga

            EseguiSqlComm(sql)

            On Error Resume Next

            Call Ridimensiona()

            On Error Resume Next

            ' Ridimensiona has already rebuilt the grid. This clears the default selection on row
            ' 0 and selects the saved row at the saved scroll position again.
            DataGrid1.Rows(0).Selected = False

            If Not IsNt(PosDgv1) Then
                DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
                DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
                DataGrid1.Rows(0).Selected = False
                DataGrid1.Rows(PosDgv1).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Order on load: translate the labels, turn NULL amounts into 0, fill the bank list, build the
    ''' work table through Azzera_reg, and load DataGrid1. Focus then starts on the payment date.
    ''' </summary>
    Private Sub PercipientiPagamenti_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Call TraduciFormPercipientiPagamenti()

        On Error Resume Next

        ' NULL amounts are set to 0 so that Azzera_reg's sums and balances see every row. A NULL
        ' ImportoDare would make Avere minus Dare NULL and drop that row from the withholding
        ' total.
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiTesta set NettoInPercipienti = 0 where NettoInPercipienti   IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiTesta set AccontiPagamenti = 0 WHERE AccontiPagamenti IS NULL"
        cn.Execute(sql)

        ' Accounts whose contoreport ends in ".0" are left out through NOT LIKE '%.0'.
        Valore = ".0"

        ' valore_1 is concatenated inside an opening "And (". Each optional clause below adds "or
        ' Conti.idconto = n" to that group, and the ")" closes it. For example, if
        ' F_AnticipiItalia returns 57, the filter ends "... or Conti.idconto = 57 )".
        valore_1 = StringaIdGruppoCogeBanca("Conti")

        sql = "SELECT "
        sql = sql & vbCrLf & " IdConto, NomeConto, number,idgruppocoge "
        sql = sql & vbCrLf & " From conti WHERE "
        sql = sql & vbCrLf & " not(contoreport Like '%" & Valore & "') And (" & valore_1

        ' Each function is called twice, once to test its result and once to place it in the
        ' query.
        If Not IsNt(F_AnticipiEspatriati()) Then
            sql = sql & vbCrLf & "  or Conti.idconto = " & F_AnticipiEspatriati() & ""
        End If

        If Not IsNt(F_AnticipiItalia()) Then
            sql = sql & vbCrLf & "  or Conti.idconto = " & F_AnticipiItalia() & ""
        End If

        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " ORDER BY nomeconto"

        ' NomeConto is shown and idconto is the value that DCBItem_SelectionChangeCommitted reads.
        Call CaricaCB(DCBItem, sql, "NomeConto", "idconto")


        On Error Resume Next

        Call Azzera_reg()


        On Error Resume Next

        ' Azzera_reg has already called Ridimensiona, so this loads DataGrid1 a second time.
        Call Ridimensiona()

        Iddata.Focus()

    End Sub
    ''' <summary>
    ''' Loads the work table into DataGrid1, joined to contatti for the name and to progetti for the
    ''' short title, sorted by name and then invoice date. The column indices used below and by the
    ''' handlers (10 balance, 11 mark, 15 idautonumber) follow this select list, so a change to it
    ''' must be matched there.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next


        sql = "SELECT "
        sql = sql & vbCrLf & " PercipientiTesta_IdPercipienti, "
        sql = sql & vbCrLf & " contatti.IDContatto, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " Debito_Credito, "
        sql = sql & vbCrLf & " DataPercipienti, "

        sql = sql & vbCrLf & " DataFattura,"
        sql = sql & vbCrLf & " NumeroFattura,"

        sql = sql & vbCrLf & " NumeroTransazione, "

        sql = sql & vbCrLf & " ImportoLordo, "
        sql = sql & vbCrLf & " Importoirpef,"
        sql = sql & vbCrLf & " SaldoPercipienti, "
        sql = sql & vbCrLf & " PagamentoSiNo, "
        sql = sql & vbCrLf & " IDprogetto,"

        sql = sql & vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " Datareport,"

        sql = sql & vbCrLf & " tmpStampapercipienti" & NomePC & ".idautonumber "

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tmpStampapercipienti" & NomePC

        sql = sql & vbCrLf & " LEFT JOIN contatti ON tmpStampapercipienti" & NomePC & ".IDContatto = contatti.IdContatto "

        sql = sql & vbCrLf & " left join progetti AS P on P.id=idprogetto "

        sql = sql & vbCrLf & " order by contatti.NomeSocietà,  DataFattura"

        Call Apri_Cs()

        Dim dt As New DataTable

        Command01 = cs.CreateCommand
        Command01.CommandText = sql

        StringaExportDataGrid1 = Command01.CommandText

        dt.Clear()
        dt.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As BindingSource = New BindingSource(dt, vbNullString)

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If Not DataGrid1.DataSource Is Nothing Then
            For Each Column As DataGridViewColumn In DataGrid1.Columns
                Column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Column.HeaderCell)
                Column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        ' Columns are auto-sized first, and the fixed widths set below then override some of them.
        DataGrid1.AutoResizeColumns()

        DataGrid1.RowTemplate.Height = 19

        DataGrid1.AutoResizeRows()
        Call Cs_close(cs, Command01)


        DataGrid1.ReadOnly = True

        On Error Resume Next

        ' The range has a single value, so this hides only the last column, idautonumber.
        For i = DataGrid1.Columns.Count - 1 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next


        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Hides the head id and the contact id. Both stay in the row for the handlers to read.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False

        DataGrid1.Columns(2).HeaderText = "Percipiente"
        DataGrid1.Columns(2).Width = 180


        DataGrid1.Columns(3).HeaderText = "Debito o Storno"
        DataGrid1.Columns(3).Width = 80

        DataGrid1.Columns(4).HeaderText = "Data "

        DataGrid1.Columns(4).Width = 80

        DataGrid1.Columns(5).HeaderText = "Data Fattura"

        DataGrid1.Columns(5).Width = 80


        ' Column 7 is NumeroTransazione. Column 6, NumeroFattura, keeps the header from the query.
        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(8).HeaderText = "Importo Lordo"

        DataGrid1.Columns(9).HeaderText = "Rit. Fisc."
        DataGrid1.Columns(10).HeaderText = "Importo Netto"
        ' Column 11 is the PagamentoSiNo value that the toggle handlers test.
        DataGrid1.Columns(11).HeaderText = "Pagamento ?"
        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).HeaderText = "Progetto"
        DataGrid1.Columns(14).Visible = False
        DataGrid1.Columns(15).Visible = False

        For i = 0 To 15
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(8).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(8).Width = 80

        DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(9).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(9).Width = 70

        DataGrid1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(10).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(10).Width = 80

        DataGrid1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(10).ReadOnly = False

        Call TraduciFormDataGrid_PercipientiPagamenti()
        On Error Resume Next

        ' The rebuild selects row 0 by default. The saved scroll position and row are restored,
        ' and any error such as a saved index past the new row count is ignored.
        DataGrid1.Rows(0).Selected = False

        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Posts one ledger transaction for each contact and project group among the marked rows. Each
    ''' transaction has a debit line on the account of the contact's TipoAnagrafica, a credit line
    ''' on the bank C_IdConto, and one line for each withholding row. For each marked head it then
    ''' adds the paid balance to AccontiPagamenti and logs a PercipientiTestaPagamento row. rrcd25
    ''' stays open for the whole run.
    ''' </summary>
    Private Sub Registra_PrimaNota()
        Dim idprogetto As Double
        Dim ContoDaCaricare As Double
        Dim IdGruppo As Double

        rrcd25.Open("PercipientiTestaPagamento", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        sql = "SELECT "
        sql = sql & vbCrLf & " IDContatto, "
        sql = sql & vbCrLf & " IDprogetto, "
        sql = sql & vbCrLf & " sum(ImportoLordo) as ImportoLordo, "
        ' Credito rows count against the others. A debit balance of 600 and a Credito balance of
        ' 100 give 500. ImportoLordo is already negative on Credito rows, so its plain sum is net
        ' in the same way.
        sql = sql & vbCrLf & " sum(case when Debito_Credito = 'Credito' then -SaldoPercipienti else SaldoPercipienti end) as SaldoPercipienti, "
        sql = sql & vbCrLf & " IDprogetto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tmpStampapercipienti" & NomePC
        ' Only rows marked for payment are posted.
        sql = sql & vbCrLf & " where not PagamentoSiNo=0 "
        sql = sql & vbCrLf & " group by idcontatto, IDprogetto"
        sql = sql & vbCrLf & " order by idcontatto"

        rrcd11.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Dim idTransazione As Double

        Do While Not rrcd11.EOF

            ' A new transaction number is obtained for each group and is read from idTransazione
            ' afterwards.
            Call AggiornaProgressivoPrimaNotaserie(idTransazione)
            idprogetto = rrcd11.Fields("idprogetto").Value

            TblInput = "select * from contatti where idcontatto = "
            TblInput = TblInput & rrcd11.Fields("idContatto").Value

            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Dim NomeSocietà As String

            NomeSocietà = rrcd21.Fields("nomesocietà").Value

            ' Shows the contact and the transaction number before that group's lines are written.
            MsgBox(S_I_Nome & NomeSocietà & vbCrLf & S_InfoRcdNr & idTransazione)

            ' The contact's site is replaced a few lines below by the site of the group's project
            ' from Sede_progetto.
            C_SedeCompetenza = rrcd21.Fields("idsede").Value

            Dim idtipoanagrafica As Double

            idtipoanagrafica = rrcd21.Fields("idtipoanagrafica").Value

            rrcd21.Close()

            TblInput = "select * from TipoAnagrafica where IdTipoAnagrafica = "
            TblInput = TblInput & idtipoanagrafica

            rrcd12.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Dim idconto As Double
            ' The debit account comes from the contact's TipoAnagrafica row, not from the contact
            ' itself.
            idconto = rrcd12.Fields("idconto").Value

            rrcd12.Close()


            Dim ProgettoRendiconto As Double

            ProgettoRendiconto = rrcd11.Fields("idprogetto").Value

            C_SedeCompetenza = Sede_progetto(ProgettoRendiconto)

            ' Filters on idtransazione = 0 so that the recordset is opened only to add new ledger
            ' rows.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd14.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd14.AddNew()

            ' idprogetto is the fixed 10000001. The group's own project goes into
            ' idprogettorendiconto.
            rrcd14.Fields("idprogetto").Value = 10000001
            rrcd14.Fields("idprogettorendiconto").Value = ProgettoRendiconto
            rrcd14.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd14.Fields("idsedeamm").Value = C_SedeCompetenza
            rrcd14.Fields("dataTransazione").Value = Iddata.Text
            rrcd14.Fields("Ref_Nr").Value = ""
            rrcd14.Fields("importodepositi").Value = 0
            rrcd14.Fields("importoprelievi").Value = 0
            ' The debit line carries the group's summed gross amount.
            rrcd14.Fields("eurodepositi").Value = rrcd11.Fields("ImportoLordo").Value
            rrcd14.Fields("europrelievi").Value = 0
            rrcd14.Fields("IdValuta").Value = 1001
            rrcd14.Fields("idContatto").Value = rrcd11.Fields("idContatto").Value
            rrcd14.Fields("idconto").Value = idconto

            rrcd14.Fields("IdGruppo").Value = Conto_Collegato(idconto)
            rrcd14.Fields("DataReport").Value = Data_report.Text

            Stringa = "Pagamento  " & Data_report.Text & " " & NomeSocietà

            rrcd14.Fields("Description").Value = VB.Left(Stringa, 60)

            rrcd14.Fields("idsede").Value = Id_SedeGlobale

            rrcd14.Fields("numerotransazione").Value = idTransazione
            ' From here to the end of the procedure, errors are ignored and execution continues
            ' with the next statement, including in later groups.
            On Error Resume Next

            rrcd14.Fields("DValuta").Value = 0
            rrcd14.Fields("AValuta").Value = 0

            ' With IdValuta 1001 the importo fields copy the euro fields, so both pairs hold the
            ' same amounts.
            If rrcd14.Fields("IdValuta").Value = 1001 Then
                rrcd14.Fields("importodepositi").Value = rrcd14.Fields("eurodepositi").Value
                rrcd14.Fields("importoprelievi").Value = rrcd14.Fields("europrelievi").Value
            End If

            rrcd14.Fields("DValuta").Value = 0
            rrcd14.Fields("AValuta").Value = 0

            rrcd14.Update()

            rrcd14.AddNew()

            rrcd14.Fields("idprogetto").Value = 10000001
            rrcd14.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd14.Fields("idsedeamm").Value = C_SedeCompetenza
            rrcd14.Fields("idprogettorendiconto").Value = rrcd11.Fields("idprogetto").Value

            rrcd14.Fields("dataTransazione").Value = Iddata.Text
            rrcd14.Fields("Ref_Nr").Value = ""

            rrcd14.Fields("importodepositi").Value = 0
            rrcd14.Fields("importoprelievi").Value = 0
            ' The credit line carries the signed balance sum. For example, gross 1000 with
            ' withholding 200 and balance 800 gives a debit of 1000 and a bank credit of 800. The
            ' withholding lines below account for the other 200.
            rrcd14.Fields("europrelievi").Value = rrcd11.Fields("SaldoPercipienti").Value
            rrcd14.Fields("IdValuta").Value = 1001
            ' The bank line has no contact, so idContatto is 0.
            rrcd14.Fields("idContatto").Value = 0
            rrcd14.Fields("eurodepositi").Value = 0


            rrcd14.Fields("idconto").Value = C_IdConto


            rrcd14.Fields("IdGruppo").Value = Conto_Collegato(C_IdConto)
            rrcd14.Fields("DataReport").Value = Data_report.Text

            Stringa = "Pagamento " & Data_report.Text & " " & NomeSocietà

            rrcd14.Fields("Description").Value = VB.Left(Stringa, 60)

            rrcd14.Fields("idsede").Value = Id_SedeGlobale


            rrcd14.Fields("numerotransazione").Value = idTransazione

            On Error Resume Next

            rrcd14.Fields("DValuta").Value = 0
            rrcd14.Fields("AValuta").Value = 0

            If rrcd14.Fields("IdValuta").Value = 1001 Then
                rrcd14.Fields("importodepositi").Value = rrcd14.Fields("eurodepositi").Value
                rrcd14.Fields("importoprelievi").Value = rrcd14.Fields("europrelievi").Value
            End If

            ' Multiplying by 0 leaves both values at 0, the same as the lines above.
            rrcd14.Fields("DValuta").Value = rrcd14.Fields("importodepositi").Value * 0
            rrcd14.Fields("AValuta").Value = rrcd14.Fields("importoprelievi").Value * 0

            rrcd14.Update()

            '---------------------------------------inserire ritenuta irpef-----------------------
            '---------------------------------------Importo riga PercipientiTestaPagamenti---------
            '--------------------------------------- in progetto 10000001 ---------------------------------
            rrcd0.Open("SELECT " & vbCrLf &
                " PercipientiTesta_IdPercipienti as idpercipienti" & vbCrLf &
                " FROM " & vbCrLf &
                " tmpStampapercipienti" & NomePC & vbCrLf &
                " where not PagamentoSiNo=0 and idcontatto = " & rrcd11.Fields("idContatto").Value & " and IDprogetto = " & idprogetto,
            cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' For each marked head of this contact and project, every PercipientiIrpef row becomes
            ' its own ledger line.
            Do While Not rrcd0.EOF

                sql = " SELECT * FROM PERCIPIENTIIRPEF WHERE IDPERCIPIENTI = " & rrcd0.Fields("IdPercipienti").Value


                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                Do While Not rrcd1.EOF
                    ' A row is skipped when IsNt is true for Avere minus Dare.
                    If IsNt(rrcd1.Fields("ImportoAvere").Value - rrcd1.Fields("ImportoDare").Value) Then
                    Else

                        rrcd14.AddNew()

                        rrcd14.Fields("idprogetto").Value = 10000001
                        'progetto rendiconto dalla scheda percipiente e nella riga ci va id della scheda percipiente
                        rrcd14.Fields("idprogettorendiconto").Value = rrcd11.Fields("idprogetto").Value
                        rrcd14.Fields("idsedecompetenza").Value = C_SedeCompetenza
                        rrcd14.Fields("idsedeamm").Value = C_SedeCompetenza
                        rrcd14.Fields("dataTransazione").Value = Iddata.Text
                        rrcd14.Fields("Ref_Nr").Value = ""

                        rrcd14.Fields("importodepositi").Value = 0
                        rrcd14.Fields("importoprelievi").Value = 0
                        rrcd14.Fields("eurodepositi").Value = 0
                        ' A positive difference is booked as a withdrawal. A negative one is moved
                        ' to deposits: Avere 50 and Dare 80 give -30, which becomes eurodepositi
                        ' 30 and europrelievi 0.
                        rrcd14.Fields("europrelievi").Value = rrcd1.Fields("ImportoAvere").Value - rrcd1.Fields("ImportoDare").Value

                        If rrcd14.Fields("europrelievi").Value < 0 Then
                            rrcd14.Fields("eurodepositi").Value = rrcd14.Fields("europrelievi").Value * -1
                            rrcd14.Fields("europrelievi").Value = 0
                        End If

                        If rrcd14.Fields("eurodepositi").Value < 0 Then
                            rrcd14.Fields("europrelievi").Value = rrcd14.Fields("eurodepositi").Value * -1
                            rrcd14.Fields("eurodepositi").Value = 0
                        End If

                        If rrcd14.Fields("importoprelievi").Value < 0 Then
                            rrcd14.Fields("importodepositi").Value = rrcd14.Fields("importoprelievi").Value * -1
                            rrcd14.Fields("importoprelievi").Value = 0
                        End If

                        If rrcd14.Fields("importodepositi").Value < 0 Then
                            rrcd14.Fields("importoprelievi").Value = rrcd14.Fields("importodepositi").Value * -1
                            rrcd14.Fields("importodepositi").Value = 0
                        End If


                        rrcd14.Fields("IdValuta").Value = 1001
                        rrcd14.Fields("idContatto").Value = 0
                        ' The withholding line uses the account stored on the PercipientiIrpef
                        ' row.
                        rrcd14.Fields("idconto").Value = rrcd1.Fields("idconto").Value
                        rrcd14.Fields("IdGruppo").Value = Conto_Collegato(rrcd14.Fields("idconto").Value)
                        rrcd14.Fields("DataReport").Value = Data_report.Text

                        Stringa = "Rit.Fisc. " & NomeSocietà
                        rrcd14.Fields("Description").Value = VB.Left(Stringa, 60)

                        rrcd14.Fields("idsede").Value = Id_SedeGlobale

                        rrcd14.Fields("numerotransazione").Value = idTransazione
                        On Error Resume Next

                        rrcd14.Fields("DValuta").Value = 0
                        rrcd14.Fields("AValuta").Value = 0

                        If rrcd14.Fields("IdValuta").Value = 1001 Then
                            rrcd14.Fields("importodepositi").Value = rrcd14.Fields("eurodepositi").Value
                            rrcd14.Fields("importoprelievi").Value = rrcd14.Fields("europrelievi").Value
                        End If

                        rrcd14.Fields("DValuta").Value = 0
                        rrcd14.Fields("AValuta").Value = 0

                        rrcd14.Update()

                        ' Stamps the withholding row with this transaction number and site, which
                        ' links it to the posting.
                        rrcd1.Fields("numerotransazione").Value = idTransazione
                        rrcd1.Fields("idsede").Value = Id_SedeGlobale

                        rrcd1.Update()
                    End If
                    rrcd1.MoveNext()
                Loop
                rrcd1.Close()


                rrcd0.MoveNext()

            Loop
            rrcd0.Close()

            ' A second pass over the same marked heads, this time reading SaldoPercipienti, which
            ' may have been changed through ImportoPagamento.
            rrcd0.Open("SELECT " & vbCrLf &
                " PercipientiTesta_IdPercipienti as idpercipienti," & vbCrLf &
                " SaldoPercipienti" & vbCrLf &
                " FROM " & vbCrLf &
                " tmpStampapercipienti" & NomePC & vbCrLf &
                " where not PagamentoSiNo=0 and idcontatto = " & rrcd11.Fields("idContatto").Value & " and IDprogetto = " & idprogetto,
            cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While Not rrcd0.EOF

                sql = " SELECT * FROM PERCIPIENTITesta WHERE IDPERCIPIENTI = " & rrcd0.Fields("IdPercipienti").Value


                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                Else

                    ' Records the payment date on the head.
                    rrcd1.Fields("DataPagamento").Value = Iddata.Text
                    ' The amount paid now is added to the head's payments. When AccontiPagamenti
                    ' reaches NettoInPercipienti, its balance becomes 0, so the HAVING clause in
                    ' Azzera_reg drops it from the next list.
                    rrcd1.Fields("AccontiPagamenti").Value = rrcd1.Fields("AccontiPagamenti").Value + rrcd0.Fields("SaldoPercipienti").Value
                    rrcd1.Update()

                    ' Logs the payment in PercipientiTestaPagamento. Ridimensiona_riepilogo later
                    ' lists these rows.
                    rrcd25.AddNew()

                    rrcd25.Fields("IdPercipienti").Value = rrcd0.Fields("IdPercipienti").Value
                    rrcd25.Fields("idconto").Value = C_IdConto

                    rrcd25.Fields("IdGruppo").Value = Conto_Collegato(rrcd25.Fields("idconto").Value)

                    rrcd25.Fields("importoprelievi").Value = 0
                    ' The logged amount is the amount paid now. Ridimensiona_riepilogo shows it as
                    ' importoPrelievi+europrelievi, which is 0 + that amount.
                    rrcd25.Fields("europrelievi").Value = rrcd0.Fields("SaldoPercipienti").Value

                    rrcd25.Fields("numerotransazione").Value = idTransazione
                    rrcd25.Fields("idsede").Value = Id_SedeGlobale
                    rrcd25.Fields("idsedeamm").Value = C_SedeCompetenza
                    rrcd25.Fields("DataPagamento").Value = Iddata.Text
                    rrcd25.Fields("IdValuta").Value = 1001
                    rrcd25.Fields("idprogettorendiconto").Value = rrcd11.Fields("idprogetto").Value
                    rrcd25.Fields("DataReport").Value = Data_report.Text

                    Stringa = "Pagamento  del " & Iddata.Text

                    rrcd25.Fields("Description").Value = VB.Left(Stringa, 60)

                    rrcd25.Update()


                End If
                rrcd1.Close()

                rrcd0.MoveNext()

            Loop
            rrcd0.Close()

            ' Closed after each group and reopened by the next group's query.
            rrcd14.Close()

            ' Both updates run once per transaction, after all of its lines are written.
            Call P_AggiornaLoco(idTransazione, Id_SedeGlobale)

            Call AggiornaScadenziari(idTransazione, Id_SedeGlobale, False)

            rrcd11.MoveNext()
        Loop

        Call Close_rrcd()

    End Sub
    ''' <summary>
    ''' Releases the shared recordsets before Back_Form runs, and ignores errors while doing so.
    ''' </summary>
    Private Sub PercipientiPagamenti_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        Call Close_rrcd()

        Call Back_Form()
    End Sub
    Private Sub Iddata_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddata.Enter
        ' Selects the whole date so that typing replaces it.
        With Iddata
            .Select(0, Len(Iddata.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab: normalise the date, check the single day with ControllaDate, copy it into
    ''' an empty report date, and move to Data_report. Any failure keeps focus on Iddata with the
    ''' text selected.
    ''' </summary>
    Private Sub Iddata_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddata.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim SaveDate As String
        Dim Isvaliddata As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            SaveDate = Iddata.Text
            Call Formatta_data(SaveDate, Isvaliddata)

            If Isvaliddata = False Then
                With Iddata
                    .Select(0, Len(Iddata.Text))
                End With
                Iddata.Focus()
                GoTo EventExitSub
            End If

            Iddata.Text = SaveDate

            If Not ControllaDate(CDate(Iddata.Text), CDate(Iddata.Text), 10000001, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Iddata.Focus()
                With Iddata
                    .Select(0, Len(Iddata.Text))
                End With
                GoTo EventExitSub
            End If


            ' The report date defaults to the payment date only when it is empty. A date already
            ' typed there is kept.
            If IsNt(Data_report.Text) Then
                Data_report.Text = Iddata.Text
            End If

            Data_report.Focus()

        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Cell 10 is SaldoPercipienti in the Ridimensiona column order.
    ''' </summary>
    Private Sub ImportoPagamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPagamento.Enter
        ' Prefills the box with the current row's balance so the user can edit it.
        On Error Resume Next

        ImportoPagamento.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(10).Value
        With ImportoPagamento
            .Select(0, Len(ImportoPagamento.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab with numeric text, the amount is normalised and formatted to two decimals.
    ''' It is then written as the SaldoPercipienti of row N_riga, and that row is marked. After that
    ''' every row with a balance below 1 is unmarked, the box is reset, the grid is reloaded and
    ''' N_riga is cleared.
    ''' </summary>
    Private Sub ImportoPagamento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoPagamento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' Text that is not numeric changes nothing.
            If Not IsNumeric(ImportoPagamento.Text) Then GoTo EventExitSub

            On Error Resume Next

            ImportoConVirgola = ImportoPagamento.Text

            Call ControllaVirgola(ImportoConVirgola)

            ImportoPagamento.Text = FormatNumber(ImportoConVirgola, 2)

            ' N_riga must come from an earlier double-click, Ctrl+S or cell click. Without it, the
            ' amount is only formatted.
            If Not IsNt(N_riga) Then


                ' The optimistic lock here differs from the pessimistic lock the other recordsets
                ' use.
                rrcd1.Open((" SELECT SaldoPercipienti FROM tmpStampaPercipienti" & NomePC & "   where idautonumber = " & N_riga), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                If Not rrcd1.EOF Then

                    rrcd1.MoveFirst()
                    rrcd1.Fields("SaldoPercipienti").Value = ImportoPagamento.Text
                    rrcd1.Update()
                End If

                sql = "update tmpstampaPercipienti" & NomePC & "  set pagamentosino=1 where idautonumber=" & N_riga
                cn.Execute(sql)

                ' Applies to the whole table. Typing 0.50 gives a balance under 1, so the row just
                ' marked is unmarked again.
                sql = "update tmpstampaPercipienti" & NomePC & "  set pagamentosino=0 where SaldoPercipienti<1"
                cn.Execute(sql)

                rrcd1.Close()
                ' The box goes back to the Italian prompt whatever the interface language is.
                ImportoPagamento.Text = "Digita Importo"
                On Error Resume Next
                Call Ridimensiona()

                ' Clearing N_riga means the next amount needs a row to be picked again.
                N_riga = Nothing

            End If

        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    Private Sub DataGrid2_Click(sender As Object, e As EventArgs) Handles DataGrid2.Click

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        On Error Resume Next

        ' Saves the DataGrid2 position and current row. Errors are ignored when no row is current.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        ' F12 resets every row, and the template for new rows, to a height of 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next

        Else
        End If

    End Sub
    Private Sub TraduciFormPercipientiPagamenti()
        On Error Resume Next

        ' Chooses label texts by Id_LinguaClient. Any code other than EN, ES, PO or FR gets the
        ' Italian texts.
        Select Case Id_LinguaClient
            Case "EN"
                ImportoPagamento.Text = "Enter Amount"
                Label1.Text = "Payment Date"
                Label2.Text = "Bank to charge"
                Label21.Text = "Enter Withholded Payments"
                Label3.Text = "Amount of payment"
                Label4.Text = "Report Date"
            Case "ES"
                ImportoPagamento.Text = "Entrar o valor"
                Label1.Text = "Fecha de pago"
                Label2.Text = "Bancos a cargar"
                Label21.Text = "Ingrese pagos percipient"
                Label3.Text = "Monto de pago"
                Label4.Text = "Informe Fecha"
            Case "PO"
                ImportoPagamento.Text = "Ingrese el monto"
                Label1.Text = "Data De Pagamento"
                Label2.Text = "Banco de cobrar"
                Label21.Text = "Pagamentos de percipient"
                Label3.Text = "Valor do Pagamento"
                Label4.Text = "Data do relatório"
            Case "FR"
                ImportoPagamento.Text = "Entrer le montant"
                Label1.Text = "Date de Paiement"
                Label2.Text = "Banque à appliquer"
                Label21.Text = "Paiement percevant"
                Label3.Text = "Montant du paiement"
                Label4.Text = "Date du rapport"
            Case Else
                ImportoPagamento.Text = "Digita Importo"
                Label1.Text = "Data pagamento"
                Label2.Text = "Banca da addebitare"
                Label21.Text = "Registrazione pagamenti Percipienti"
                Label3.Text = "Importo pagamento"
                Label4.Text = "Data report"
        End Select

    End Sub

End Class
