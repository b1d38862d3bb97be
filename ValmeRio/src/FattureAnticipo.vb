' Lets the user pick invoices to present to a bank for an advance, up to the room left on the
' bank's advance credit line. On load, the form copies eligible customer credits into
' ClientiAnticipoFatture, removes settled ones and clears every emetti flag. It then fills the
' bank and portfolio grids through Ridimensiona and computes capacity and portfolio totals through
' CalcolaTotale. Picking a bank or confirming a date recomputes those totals. Command2 runs
' Emissione, which flags the oldest unpresented invoices with emetti = 1 until the requested
' amount is covered, then hands the totals to FattureAnticipo1 and hides this form.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Friend Class FattureAnticipo
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Row index of DataGrid1 saved by the double-click before the banche form opens, so the load
    ''' handler can scroll back to that bank.
    ''' </summary>
    Dim Posizione As Double
	''' <summary>
	''' Hold the SQL text that filled DataGrid1 and DataGrid2, assigned in Ridimensiona.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim StringaExportDataGrid2 As String
	
	Dim C_Stato As Double
	
	Dim valida As Boolean
	Dim ImportoConVirgola As String
	Dim dirSelected As String
	''' <summary>
	''' Running sum of the amounts Emissione has flagged so far, rounded per invoice to two
	''' decimals.
	''' </summary>
	Dim TotaleDistinta As Decimal
    Dim NumeroRiba As Integer
    Dim NumeroRibaInizio As Integer
    Dim NumeroDistinta As Double
    Dim NumeroFattura As String
    Dim QuanteRiba As Integer
	
	Dim ccorrente As String
	Dim CodAbi As String
	Dim CodCab As String
	
	Dim CodiceSia As String
    Dim idCliente As String

    ''' <summary>
    ''' Day after the chosen date, so the strict "datafattura &lt;" filter in Emissione includes
    ''' invoices dated on the chosen day itself.
    ''' </summary>
    Dim DataComodo As Date
	
	Dim iii As Double
	Dim StringaFattura As String
	Dim Firma As String

    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
	
	''' <summary>
	''' Stores the chosen advance account (the idconto value set by CaricaConti) in Id_ContoBanca,
	''' so that CalcolaTotale limits capacity to that bank before the date gets focus.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        Id_ContoBanca = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        CalcolaTotale()
        Data.Focus()
	End Sub
	
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		On Error Resume Next
        DataCombo1.Select(0, Len(DataCombo1.Text))
		
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) recalculates and moves on, but only once an account has been chosen.
	''' </summary>
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If Not IsNt(Id_ContoBanca) Then
                CalcolaTotale()
                Data.Focus()
            End If
        End If
    End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
	End Sub
	
	''' <summary>
	''' Each guard exits silently on missing or negative input; only a False result from
	''' ControllaDate shows a message. An amount of 0 passes these checks.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Id_ContoBanca) Then Exit Sub
        If IsNt(Data.Text) Then Exit Sub
        If IsNt(ImportoEmissione.Text) Then Exit Sub
        If ImportoEmissione.Text < 0 Then Exit Sub
        If IsDate(Data.Text) = False Then Exit Sub
        If ControllaDate(Today, Today, 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Emissione must finish flagging rows before FattureAnticipo1 is loaded, because the next
        ' form receives this form's totals and the rows are already marked in the table.
        Emissione()
        LoadForm("FattureAnticipo1", True)
        FattureAnticipo1.DataCombo1.Text = DataCombo1.Text
        FattureAnticipo1.Data.Text = Data.Text
        FattureAnticipo1.ImportoEmissione.Text = ImportoEmissione.Text
        FattureAnticipo1.TotaleDistinta.Text = TotalePortafoglio.Text
        FattureAnticipo1.Activate()
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Marks invoices for presentation by setting emetti = 1, taking them oldest first (by
    ''' datafattura, then idfornitore) until the flagged total reaches ImportoEmissione. The load
    ''' handler resets every flag to 0, so each run starts from a clean table.
    ''' </summary>
    Private Sub Emissione()
        If IsNt(ImportoEmissione.Text) Then Exit Sub
        If IsNt(Id_ContoBanca) Then Exit Sub
        TotaleDistinta = 0
        NumeroRiba = 0
        QuanteRiba = 0
        ' DateSerial rolls day overflow into the next month, so 31/01 gives 01/02 rather than an
        ' invalid date.
        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text) + 1)

        sql = "SELECT     "
        sql = sql & vbCrLf & " id, importopagamento, Emetti"
        sql = sql + vbCrLf + " From "
        sql = sql + vbCrLf + " ClientiAnticipoFatture"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql + vbCrLf + " datafattura < " & StringaData(DataComodo)
        sql = sql & vbCrLf & " and "
        sql = sql + vbCrLf + " (Presentata =0 or Presentata is null) "
        sql = sql & vbCrLf & " order by "
        sql = sql + vbCrLf + " datafattura,  "
        sql = sql + vbCrLf + " idfornitore  "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Nothing to present: the user is told and the recordset is closed before leaving.
        If rrcd1.EOF Then
            MsgBox(S_Info_NoInvoices)
            Close_rrcd()
            Exit Sub
        End If

        TotaleDistinta = 0

        Do Until rrcd1.EOF
            ' Invoices with a null or negative amount are skipped: not flagged and not counted.
            If IsNt(rrcd1.Fields("ImportoPagamento").Value) Then
            ElseIf rrcd1.Fields("ImportoPagamento").Value < 0 Then
            Else
                sql = "update ClientiAnticipoFatture set emetti = 1"
                sql = sql + vbCrLf + " where "
                sql = sql + vbCrLf + " id = " & rrcd1.Fields("id").Value
                ' Each qualifying row is flagged by a separate UPDATE through EseguiSqlComm while
                ' rrcd1 is still open on the same table.
                EseguiSqlComm(sql)
                TotaleDistinta += Math.Round(rrcd1.Fields("ImportoPagamento").Value, 2)
                ' The test runs after the row is flagged, so the row that crosses the target is
                ' included. Example: target 1000 with invoices 400, 300, 500 flags all three for
                ' 1200. With a target of 0, exactly one row is flagged.
                If TotaleDistinta >= ImportoEmissione.Text + 0 Then
                    Exit Do
                End If
            End If
            rrcd1.MoveNext()
        Loop

        Close_rrcd()
    End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
		
	End Sub
	
	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		
		With Data
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            Val_Data = Data.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                Data.SelectionStart = 0
                Data.SelectionLength = Len(Data.Text)
                Data.Focus()
            Else
                Data.Text = Val_Data
                CalcolaTotale()
                ImportoEmissione.Focus()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	''' <summary>
	''' Fills TotaleCapienza with the remaining advance credit and TotalePortafoglio with
	''' unpresented invoices up to the chosen date. It then proposes ImportoEmissione as the smaller
	''' of the two when a bank is selected, or as the portfolio total when none is.
	''' </summary>
	Private Sub CalcolaTotale()

        sql = "SELECT "
        sql = sql + vbCrLf + " IdBanca, "
        sql = sql + vbCrLf + " banca.IDContobanca,"
        sql = sql + vbCrLf + " banca.IDContobancasbf,"
        sql = sql + vbCrLf + " banca.IDContobancaaf,"
        sql = sql + vbCrLf + " NomeBanca, "
        ' The three subqueries give each bank's net movement on its cash, sbf and advance accounts
        ' from partitadoppia. The sbf balance is signed the opposite way to the other two.
        sql = sql + vbCrLf + " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql = sql + vbCrLf + "  From partitadoppia"
        sql = sql + vbCrLf + "   WHERE"
        sql = sql + vbCrLf + " partitadoppia.IDConto = banca.IDContobanca ) AS UtilizzoCassa,"
        sql = sql + vbCrLf + " FidoSbfperc,"
        sql = sql + vbCrLf + " FidoSbf,"
        sql = sql + vbCrLf + " (SELECT cast(SUM((eurodepositi - EuroPrelievi))  AS decimal(18, 2))"
        sql = sql + vbCrLf + "  From partitadoppia"
        sql = sql + vbCrLf + "   WHERE"
        sql = sql + vbCrLf + " partitadoppia.IDConto = banca.IDContobancasbf"
        sql = sql + vbCrLf + " ) As UtilizzoSbf,"
        sql = sql + vbCrLf + " FidoAFperc,"
        sql = sql + vbCrLf + " FidoAf,"
        sql = sql + vbCrLf + " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql = sql + vbCrLf + "  From partitadoppia"
        sql = sql + vbCrLf + "   WHERE"
        sql = sql + vbCrLf + " partitadoppia.IDConto = banca.IDContobancaAF "
        sql = sql + vbCrLf + " ) AS UtilizzoAF"
        sql = sql + vbCrLf + " from "
        sql = sql + vbCrLf + " banca "
        ' Without a selected account the query covers every bank, so capacity is summed over all
        ' of them.
        If Not IsNt(Id_ContoBanca) Then
            sql = sql + vbCrLf + " where "
            sql = sql + vbCrLf + " idcontobancaaf =  " & Id_ContoBanca
        End If

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim TotaleCredito As Decimal = 0

        Do Until rrcd0.EOF

            With rrcd0

                ' Resume Next applies inside the loop, so a failing arithmetic step on an odd
                ' field value is skipped and the loop carries on with the partial total.
                On Error Resume Next

                ' Capacity per bank is FidoAf scaled by FidoAFPerc when a percentage is set, minus
                ' the advance used. Example: FidoAf 100000 at 80% gives 80000; usage of 30000
                ' leaves 50000.
                If Not IsNt(.Fields("FidoAf").Value) Then
                    If Not IsNt(.Fields("FidoAFPerc").Value) Then
                        TotaleCredito = TotaleCredito + ((.Fields("FidoAf").Value * .Fields("FidoAFPerc").Value) / 100)
                    Else
                        TotaleCredito = TotaleCredito + .Fields("FidoAf").Value
                    End If
                End If

                If Not IsNt(.Fields("utilizzoAf").Value) Then
                    TotaleCredito = TotaleCredito - .Fields("utilizzoAf").Value
                End If
            End With
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()

        TotaleCapienza.Text = FormatNumber(TotaleCredito, 2)
        ' Overwritten below, since the proposed amount depends on the portfolio total computed
        ' next.
        ImportoEmissione.Text = TotaleCapienza.Text

        If IsNt(Data.Text) Then Data.Text = "31/12/2025"

        sql = "SELECT "
        sql = sql & vbCrLf & " sum(ImportoPagamento) as Totale "
        sql = sql & vbCrLf & "  From clientianticipofatture"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & " (Presentata =0 or Presentata is null)"

        ' Same next-day bound as Emissione, so the portfolio total covers the same invoices
        ' Emissione would take.
        Dim ppp As Date = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text) + 1)
        sql = sql & vbCrLf & " and Datafattura < " & StringaData(ppp)

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim Totale As Decimal = 0
        If Not rrcd0.EOF Then
            With rrcd0
                On Error Resume Next
                ' SUM returns one row even when nothing matches; the null total then fails to
                ' assign under Resume Next, so Totale stays 0.
                Totale = .Fields("Totale").Value
            End With
        End If
        rrcd0.Close()
        TotalePortafoglio.Text = FormatNumber(Totale, 2)

        ImportoEmissione.Text = Totale

        ' The comparison is against the formatted capacity text, which is converted implicitly.
        ' Example: portfolio 70000 and capacity 50000 propose 50000; portfolio 30000 proposes
        ' 30000.
        If Totale > TotaleCapienza.Text And Not IsNt(Id_ContoBanca) Then
            ImportoEmissione.Text = TotaleCapienza.Text
        End If

        ImportoEmissione.Text = FormatNumber(ImportoEmissione.Text, 2)

	End Sub
	
	''' <summary>
	''' Column 0 of DataGrid1 is IdBanca. Double-clicking opens that bank in the banche form, and
	''' the row is remembered in Posizione for the return.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then Exit Sub

        Me.Cursor = Cursors.AppStarting

        id_banca = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        Posizione = DataGrid1.CurrentRow.Index
        LoadForm("banche", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub
	
	''' <summary>
	''' Lists only banks that have an advance account. The combo value is IDContobancaAf, which is
	''' the column CalcolaTotale filters on.
	''' </summary>
	Private Sub CaricaConti()
		sql = "select IDContobancaAf as idconto,"
		sql = sql + vbCrLf + " NomeBanca "
		sql = sql + vbCrLf + " from  banca where IDContobancaAf > 0 and not IDContobancaAf is null"
		sql = sql + vbCrLf + " ORDER BY  NomeBanca "
		Call CaricaCB(DataCombo1, sql, "NomeBanca", "idconto")
		On Error Resume Next
		' Clearing the text leaves no bank shown at start, matching Id_ContoBanca = 0 set in the
		' load handler.
		DataCombo1.Text = ""
		
	End Sub
	
	Private Sub FattureAnticipo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormFattureAnticipo()

        CaricaConti()

		On Error Resume Next
		' Reset so the first CalcolaTotale covers all banks.
		Id_ContoBanca = 0
		
		' Copies into the advance table each non-Riba credit whose transaction has a partitadoppia
		' row with tipoiva 'V'. DataScadenza is taken as the latest payment date found in
		' ClientiIncassi.
		sql = "INSERT INTO ClientiAnticipoFatture"
		sql = sql + vbCrLf + " (IdScadenziario, IdFornitore, NumeroFattura, DataFattura, ImportoPagamento,DataScadenza)"
		sql = sql + vbCrLf + " SELECT     "
		sql = sql + vbCrLf + " ClientiCrediti.IdDebito, "
		sql = sql + vbCrLf + " ClientiCrediti.IDFornitore, "
		sql = sql + vbCrLf + " ClientiCrediti.NumeroFattura, "
		sql = sql + vbCrLf + " ClientiCrediti.DataEmissione, "
		sql = sql + vbCrLf + " ClientiCrediti.ImportoDebito, "
		sql = sql + vbCrLf + " MAX(ClientiIncassi.DataPagamento) "
		sql = sql + vbCrLf + " From ClientiCrediti "
		sql = sql + vbCrLf + " INNER JOIN"
		sql = sql + vbCrLf + "   ClientiIncassi ON ClientiCrediti.Iddebito = ClientiIncassi.IdDebito"
		
		sql = sql + vbCrLf + " where "
		sql = sql + vbCrLf + " (ClientiCrediti.Riba = 0) "
		sql = sql + vbCrLf + " AND "
		sql = sql + vbCrLf + " not (ClientiCrediti.idtransazione = 0 or ClientiCrediti.idtransazione is null) "
		sql = sql + vbCrLf + " AND  EXISTS"
		sql = sql + vbCrLf + "(SELECT     numerotransazione"
		sql = sql + vbCrLf + " From partitadoppia"
		sql = sql + vbCrLf + " WHERE      numerotransazione = ClientiCrediti.idTransazione AND tipoiva LIKE 'V')"
		sql = sql + vbCrLf + " AND "
		' Both NOT EXISTS tests stop duplicates: one by credit id, one by invoice number plus
		' date. Repeated loads therefore never insert the same invoice twice.
		sql = sql + vbCrLf + " (NOT EXISTS"
		sql = sql + vbCrLf + " (SELECT     idscadenziario"
		sql = sql + vbCrLf + " From ClientiAnticipoFatture"
		sql = sql + vbCrLf + " WHERE      ClientiAnticipoFatture.idscadenziario = ClientiCrediti.iddebito)"
		sql = sql + vbCrLf + " )"
		
		sql = sql + vbCrLf + " AND not EXISTS"
		sql = sql + vbCrLf + "(SELECT     numerofattura"
		sql = sql + vbCrLf + " From ClientiAnticipoFatture"
		sql = sql + vbCrLf + " WHERE  ClientiAnticipoFatture.numerofattura = ClientiCrediti.NumeroFattura "
		sql = sql + vbCrLf + " and    ClientiAnticipoFatture.DataFattura = ClientiCrediti.DataEmissione )"
		
		sql = sql + vbCrLf + " group by "
		sql = sql + vbCrLf + " ClientiCrediti.IdDebito, "
		sql = sql + vbCrLf + " ClientiCrediti.IDFornitore, "
		sql = sql + vbCrLf + " ClientiCrediti.NumeroFattura, "
		sql = sql + vbCrLf + " ClientiCrediti.DataEmissione, "
		sql = sql + vbCrLf + " ClientiCrediti.ImportoDebito "
		
		' From here on, any failing statement shows its error text and execution resumes at the
		' next statement.
		On Error GoTo errgr
        EseguiSqlComm(sql)

        ' Drops rows whose instalments in ClientiIncassi have nothing left to pay, where
        ' importopagamento minus importopagato is zero or negative.
        sql = "DELETE FROM ClientiAnticipoFatture"
        sql = sql + vbCrLf + " Where Exists"
        sql = sql + vbCrLf + " (SELECT     iddebito"
        sql = sql + vbCrLf + " From Clientiincassi"
        sql = sql + vbCrLf + " WHERE      "
        sql = sql + vbCrLf + " ClientiAnticipoFatture.idscadenziario = Clientiincassi.iddebito "
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " ((importopagamento - importopagato) < 0 OR"
        sql = sql + vbCrLf + " (importopagamento - importopagato) = 0))"
		
        EseguiSqlComm(sql)

        ' Clears every flag so a previous, unconfirmed Emissione run does not carry over.
        sql = "update clientianticipofatture set emetti = 0"
        EseguiSqlComm(sql)

        ' Grids must be filled first: Ridimensiona can set Data from the portfolio grid, and
        ' CalcolaTotale reads Data.
        Ridimensiona()
        CalcolaTotale()
        If IsNt(Posizione) = False Then
            On Error Resume Next
            ' Scrolls so the remembered row sits one below the top, then moves the selection from
            ' the first rows to it. Any failure here, such as an out-of-range index, is skipped.
            DataGrid1.FirstDisplayedScrollingRowIndex() = Posizione - 1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Posizione).Selected = True
        End If
        Exit Sub
' Error exit for the SQL steps above: the message is shown, then Resume Next continues the load.
errgr:

        MsgBox(Err.Description)
        Resume Next
    End Sub
	
	Private Sub FattureAnticipo_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		Call Back_Form
		
	End Sub
	
	''' <summary>
	''' Loads both grids from fresh queries on the cs connection and formats them. The bank grid
	''' lists every bank with its three credit lines and usage; the portfolio grid shows unpresented
	''' invoice totals grouped by invoice date.
	''' </summary>
	Private Sub Ridimensiona()
        On Error Resume Next

        sql = "SELECT "
        sql = sql + vbCrLf + " IdBanca, "
        sql = sql + vbCrLf + " banca.IDContobanca,"
        sql = sql + vbCrLf + " banca.IDContobancasbf,"
        sql = sql + vbCrLf + " banca.IDContobancaaf,"
        sql = sql + vbCrLf + " NomeBanca, "
        sql = sql + vbCrLf + " FidoCassa,"
        sql = sql + vbCrLf + " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql = sql + vbCrLf + "  From partitadoppia"
        sql = sql + vbCrLf + "   WHERE"
        sql = sql + vbCrLf + " partitadoppia.IDConto = banca.IDContobanca ) AS UtilizzoCassa,"
        sql = sql + vbCrLf + " FidoSbfperc,"
        sql = sql + vbCrLf + " FidoSbf,"
        sql = sql + vbCrLf + " (SELECT cast(SUM((eurodepositi - EuroPrelievi))  AS decimal(18, 2))"
        sql = sql + vbCrLf + "  From partitadoppia"
        sql = sql + vbCrLf + "   WHERE"
        sql = sql + vbCrLf + " partitadoppia.IDConto = banca.IDContobancasbf"
        sql = sql + vbCrLf + " ) As UtilizzoSbf,"
        sql = sql + vbCrLf + " FidoAFperc,"
        sql = sql + vbCrLf + " FidoAf,"
        sql = sql + vbCrLf + " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql = sql + vbCrLf + "  From partitadoppia"
        sql = sql + vbCrLf + "   WHERE"
        sql = sql + vbCrLf + " partitadoppia.IDConto = banca.IDContobancaAF "
        sql = sql + vbCrLf + " ) AS UtilizzoAF"
        sql = sql + vbCrLf + " from "
        sql = sql + vbCrLf + " banca "
        sql = sql + vbCrLf + " order by nomebanca"

        Apri_Cs()

        ' Each grid gets a new DataTable wrapped in a BindingSource. Column header cells are
        ' replaced with auto-filter cells so the user can filter by column.
        Elenco = New DataTable
        Dim cm1 = New SqlClient.SqlCommand
        cm1 = cs.CreateCommand
        cm1.CommandText = sql
        StringaExportDataGrid1 = cm1.CommandText

        Elenco.Clear()
        Elenco.Load(cm1.ExecuteReader)
        cm1.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim DbDataSource1 = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = DbDataSource1

        If DataGrid1.DataSource IsNot Nothing Then

            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, cm1)
        ' Grid is made read-only only after binding and formatting, since the columns are editable
        ' while being set up.
        DataGrid1.ReadOnly = True

        On Error Resume Next

        sql = "SELECT "
        sql = sql & vbCrLf & " (DataFattura) As Scadenza, "
        sql = sql & vbCrLf & " sum(ImportoPagamento) as Totale "
        sql = sql & vbCrLf & "  From ClientiAnticipoFatture"
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & " (Presentata =0 or Presentata is null) "
        sql = sql + vbCrLf + "  group By DataFattura"
        sql = sql & vbCrLf & " order by DataFattura"

        Apri_Cs()

        Portafoglio = New DataTable
        Dim cm2 = New SqlClient.SqlCommand
        cm2 = cs.CreateCommand
        cm2.CommandText = sql
        StringaExportDataGrid2 = cm2.CommandText

        Portafoglio.Clear()
        Portafoglio.Load(cm2.ExecuteReader)
        cm2.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim DbDataSource2 = New BindingSource(Portafoglio, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = DbDataSource2
        If DataGrid2.DataSource IsNot Nothing Then

            For Each column As DataGridViewColumn In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, cm2)
        DataGrid2.ReadOnly = True

        On Error Resume Next

        ' When Data is still empty, it is filled from the Scadenza of the portfolio grid's current
        ' row. Errors here are skipped by Resume Next.
        If Not IsNt(DataGrid2.Rows.Count) And IsNt(Data.Text) Then
            DataGrid1.Rows(DataGrid2.Rows.Count).Selected = True
            Data.Text = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("scadenza").Value
        End If

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next i
        ' Column indexes below follow the SELECT order: 0 IdBanca, 1-3 account ids, 4 NomeBanca, 5
        ' FidoCassa, 6 UtilizzoCassa, 7-9 sbf, 10-12 advance. Reordering the query shifts every
        ' header and format.
        DataGrid1.Columns.Item(0).Visible = False

        DataGrid1.Columns.Item(4).HeaderText = "Nome "
        DataGrid1.Columns.Item(4).ReadOnly = True
        DataGrid1.Columns.Item(4).Width = 350
        For i = 5 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns.Item(i).Width = 110
            DataGrid1.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
        Next i
        ' Account id columns 1-3 are kept in the table but hidden.
        For i = 1 To 3
            DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns.Item(i).Visible = False
        Next i

        DataGrid1.Columns.Item(7).Width = 70
        DataGrid1.Columns.Item(7).HeaderText = "Sbf %"
        DataGrid1.Columns.Item(7).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns.Item(10).Width = 70
        DataGrid1.Columns.Item(10).DefaultCellStyle.Format = "#,##0.00"

        DataGrid1.Columns.Item(5).HeaderText = "Fido Cassa"
        DataGrid1.Columns.Item(6).HeaderText = "Cassa Utilizzo(-)"
        DataGrid1.Columns.Item(8).HeaderText = "Fido Sbf"
        DataGrid1.Columns.Item(9).HeaderText = "Sbf Utilizzo"
        DataGrid1.Columns.Item(10).HeaderText = "Af %"
        DataGrid1.Columns.Item(11).HeaderText = "Fido Af"
        DataGrid1.Columns.Item(12).HeaderText = "Af Utilizzo"
        DataGrid1.Columns.Item(0).HeaderText = "Emissione"

        ' Column 0 is the invoice date and column 1 the grouped total.
        DataGrid2.Columns.Item(0).Width = 100
        DataGrid2.Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid2.Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns.Item(1).Width = 110

        DataGrid2.Columns.Item(1).DefaultCellStyle.Format = "#,##0.00"

        Call TraduciFormDataGrid_FattureAnticipo()
    End Sub
	
	Private Sub ImportoEmissione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoEmissione.Enter
		
		With ImportoEmissione
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	''' <summary>
	''' Enter or Tab normalises the decimal separator with ControllaVirgola and reformats to two
	''' decimals; an empty box becomes 0.00.
	''' </summary>
	Private Sub ImportoEmissione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoEmissione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Cleared first so the Err check below reflects only this conversion. Focus moves to
            ' Command2 when the check passes, otherwise it stays on the amount.
            Err.Clear
		
            If Not IsNt(ImportoEmissione.Text) Then
                ImportoConVirgola = ImportoEmissione.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoEmissione.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImportoEmissione.Text = FormatNumber(0, 2)
            End If
		
            If IsNt(Err.Number) = True Then
                Command2.Focus()
            Else
                ImportoEmissione.Focus()
            End If
		
        End If
        ' Writes the key back and swallows it when KeyAscii is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	''' <summary>
	''' F12 resets the template and every existing row to the standard height of 19.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		Else
		End If
	End Sub
	
	''' <summary>
	''' Same F12 height reset for the portfolio grid.
	''' </summary>
	Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
		On Error Resume Next
		If DataGrid2 Is Nothing Then Exit Sub
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next
		Else
		End If
	End Sub
	
	''' <summary>
	''' Picks label texts by Id_LinguaClient. Any code not listed, including an empty one, falls
	''' back to Italian.
	''' </summary>
	Private Sub TraduciFormFattureAnticipo()
		
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
                Label21.Text = "Installment"
                lblLabels0.Text = "Due Date"
                lblLabels1.Text = "Account"
                lblLabels2.Text = "Disposal amount"
                lblLabels3.Text = "Total at Disposal"
                lblLabels4.Text = "Total Allowed"
			Case "ES"
                Label21.Text = "Adelantos facturas"
                lblLabels0.Text = "Fecha límite"
                lblLabels1.Text = "Cuenta"
                lblLabels2.Text = "Monto Presentación"
                lblLabels3.Text = "Cartera Total"
                lblLabels4.Text = "Capacidad total"
			Case "PO"
                Label21.Text = "Faturas avançar"
                lblLabels0.Text = "Expiração"
                lblLabels1.Text = "Conta"
                lblLabels2.Text = "Montante Apresentação"
                lblLabels3.Text = "Carteira Total"
                lblLabels4.Text = "Capacidade total"
			Case "FR"
                Label21.Text = "Factures avancent"
                lblLabels0.Text = "Date Limite"
                lblLabels1.Text = "Compte"
                lblLabels2.Text = "Montant Présentation"
                lblLabels3.Text = "Portefeuille total"
                lblLabels4.Text = "Capacité totale"
			Case Else
                Label21.Text = "Anticipo Fatture"
                lblLabels0.Text = "Scadenza"
                lblLabels1.Text = "Conto"
                lblLabels2.Text = "Importo Presentazione"
                lblLabels3.Text = "Totale Portafoglio"
                lblLabels4.Text = "Totale Capienza"
			
		End Select
		
	End Sub
End Class
