' Drives the screen that chooses which unpresented Ri.Ba. receivables in clientiriba get flagged
' for issue to a bank, up to a chosen due date and amount. On load it clears every emetti flag,
' sets the date to the latest open due date, and fills a grid of banks with their credit lines and
' their usage summed from partitadoppia. CalcolaTotale runs whenever the account or date is
' confirmed. It works out the portfolio due by that date and the remaining sbf capacity, and
' proposes the smaller of the two when an account is chosen. Confirming runs Emissione, which
' flags receivables in due-date order until the amount is reached, then passes the values to
' RibaEmissione1 and hides this form. Id_ContoBanca, sql, cn and the recordsets are shared outside
' this class, so each recordset is closed before it is reopened.
Imports System.Data.SqlClient
Partial Friend Class RibaEmissione
    Inherits System.Windows.Forms.Form
    'dichiarazioni per la griglia
    Dim Command As New SqlCommand
    ''' <summary>
    ''' StringaExportDataGrid1 keeps the exact SQL text that Ridimensiona used to fill DataGrid1.
    ''' </summary>
    Dim StringaExportDataGrid1, StringaExportDataGrid2 As String
    ''' <summary>
    ''' Saved by DataGrid1_DoubleClick before the bank form opens and read back at the end of
    ''' Ridimensiona, so the same scroll position and row are restored when the grid is rebuilt.
    ''' </summary>
    Dim PosStart1, PosDgv1 As Double
    ''' <summary>
    ''' Only DataGrid2_Click records these; nothing in this class reads them back.
    ''' </summary>
    Dim PosStart2, PosDgv2 As Double
    Dim C_Stato As Double
    ''' <summary>
    ''' Filled by Formatta_data in Data_KeyPress; False means the typed date was rejected.
    ''' </summary>
    Dim valida As Boolean

    Dim ImportoConVirgola, dirSelected As String
    ''' <summary>
    ''' Running total of flagged receivables in Emissione; it is reset to zero before each run, so
    ''' earlier runs never carry over.
    ''' </summary>
    Dim TotaleDistinta As Decimal
    Dim NumeroRiba As Integer
    Dim NumeroRibaDistinta As Integer
    Dim NumeroRibaInizio As Integer
    Dim NumeroDistinta As Double
    Dim NumeroFattura As String
    Dim QuanteRiba As Integer
    Dim ccorrente, CodAbi, CodCab As String
    Dim CodiceSia As String
    Dim idCliente As String
    ''' <summary>
    ''' Used by Emissione as the day after the chosen due date; CalcolaTotale declares its own local
    ''' of the same name, so the two never share a value.
    ''' </summary>
    Dim DataComodo As Date
    Dim iii As Double
    Dim StringaFattura As String
    Dim Firma As String
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    Private Sub DCBItem_SelectionChangeCommitted(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.SelectionChangeCommitted

        ' Committing with no item selected leaves the current account and totals unchanged.
        If DCBItem.SelectedValue Is Nothing Then Exit Sub

        ' Id_ContoBanca is the sbf account id (the combo's value member from CaricaConti), and
        ' CalcolaTotale filters banks by it.
        Id_ContoBanca = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        CalcolaTotale()
        Data.Focus()
    End Sub
    Private Sub DCBItem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        With DCBItem
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Enter (13) or Tab (9) confirms the account: totals are refreshed and focus moves on to
        ' the date.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If Not IsNt(Id_ContoBanca) Then
                CalcolaTotale()
                Data.Focus()
            End If
        End If
    End Sub
    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        ' Issuing needs an account, a date and a non-negative amount; any missing value returns
        ' silently with nothing flagged.
        If IsNt(Id_ContoBanca) Then Exit Sub
        If IsNt(Data.Text) Then Exit Sub
        If IsNt(ImportoEmissione.Text) Then Exit Sub
        If ImportoEmissione.Text < 0 Then Exit Sub

        If Not IsDate(Data.Text) Then Exit Sub
        Dim datavalidata As Boolean
        ' Both date arguments are today's date, so the check is made on the current day and not on
        ' the due date typed into Data.
        datavalidata = ControllaDate(Today, Today, 10000001, Id_SedeGlobale)

        If datavalidata = False Then
            MsgBox(S_WrongDate, vbCritical)
            Exit Sub
        End If

        ' Emissione must run before RibaEmissione1 is loaded, because that form works on the rows
        ' whose emetti flag was just set.
        Emissione()
        TreatForms.LoadForm("RibaEmissione1", True)
        RibaEmissione1.Combo1.Text = DCBItem.Text
        RibaEmissione1.Data.Text = Data.Text
        RibaEmissione1.ImportoEmissione.Text = ImportoEmissione.Text
        ' The next form gets the whole portfolio total from TotalePortafoglio, not the capped
        ' issue amount.
        RibaEmissione1.TotaleDistinta.Text = TotalePortafoglio.Text
        RibaEmissione1.Activate()
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Flags receivables for issue by setting emetti = 1, working through unpresented ones due on
    ''' or before Data in ascending due date, then idfornitore. It stops after the first row that
    ''' brings the running total to or above ImportoEmissione. Example: amounts 100, 200, 300 with a
    ''' requested 250 flag the first two (total 300), so the flagged total can exceed the request by
    ''' part of one receivable.
    ''' </summary>
    Private Sub Emissione()

        If IsNt(ImportoEmissione.Text) Then Exit Sub

        If IsNt(Id_ContoBanca) Then Exit Sub
        TotaleDistinta = 0
        NumeroRiba = 0
        QuanteRiba = 0
        NumeroRibaDistinta = 0
        ' DateSerial rolls over, so 31/12/2025 gives 01/01/2026; the query then uses "< next day"
        ' so any time part on the due day is still included.
        DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)) + 1)
        sql = "SELECT     "
        sql = sql & vbCrLf & " id, importopagamento, Emetti"
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " ClientiRiba"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " datascadenza < " & StringaData(DataComodo)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (Presentata =0 or Presentata is null) "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " DataScadenza,  "
        sql = sql & vbCrLf & " idfornitore  "
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' No eligible receivables: a message is shown and nothing is flagged.
        If rrcd1.EOF Then
            MsgBox(S_NoRcd)
            Close_rrcd()
            Exit Sub
        End If

        TotaleDistinta = 0
        While Not rrcd1.EOF
            ' Rows with a null amount are neither flagged nor counted.
            If Not IsNt(rrcd1.Fields("ImportoPagamento").Value) Then
                sql = "update clientiriba set emetti = 1"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " id = " & rrcd1.Fields("id").Value

                ' Each row is updated by its own statement as soon as it is counted, so rows
                ' flagged before a failure stay flagged.
                EseguiSqlComm(sql)

                ' Each amount is rounded to two decimals before it is added, so the stop test
                ' compares cent-rounded sums.
                TotaleDistinta = TotaleDistinta + Math.Round(rrcd1.Fields("ImportoPagamento").Value, 2)

                If TotaleDistinta >= CDbl(ImportoEmissione.Text) + 0 Then
                    Exit While
                End If
            End If

            rrcd1.MoveNext()
        End While
        Close_rrcd()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    Private Sub Data_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Data.Enter
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Data.KeyPress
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
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Recomputes the three figures on the form. TotaleCapienza is the sum of FidoSbf minus
    ''' UtilizzoSbf over every bank whose cash, sbf or af account equals Id_ContoBanca.
    ''' TotalePortafoglio is the sum of unpresented receivables due on or before Data.
    ''' ImportoEmissione becomes the portfolio total, capped at the capacity when an account is
    ''' chosen. Example: FidoSbf 50,000 and UtilizzoSbf 12,000 give 38,000; a 45,000 portfolio then
    ''' proposes 38,000.
    ''' </summary>
    Private Sub CalcolaTotale()


        sql = "SELECT "
        sql &= vbCrLf & " IdBanca, "
        sql &= vbCrLf & " banca.IDContobanca,"
        sql &= vbCrLf & " banca.IDContobancasbf,"
        sql &= vbCrLf & " banca.IDContobancaaf,"
        sql &= vbCrLf & " NomeBanca, "
        sql &= vbCrLf & " FidoCassa,"
        sql &= vbCrLf & " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql &= vbCrLf & "  From partitadoppia"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " partitadoppia.IDConto = banca.IDContobanca ) AS UtilizzoCassa,"
        sql &= vbCrLf & " FidoSbfperc,"
        sql &= vbCrLf & " FidoSbf,"
        ' Sbf usage is deposits minus withdrawals on the sbf account, the reverse sign of the cash
        ' and af subqueries.
        sql &= vbCrLf & " (SELECT cast(SUM((eurodepositi - EuroPrelievi))  AS decimal(18, 2))"
        sql &= vbCrLf & "  From partitadoppia"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " partitadoppia.IDConto = banca.IDContobancasbf"
        sql &= vbCrLf & " ) As UtilizzoSbf,"
        sql &= vbCrLf & " FidoAFperc,"
        sql &= vbCrLf & " FidoAf,"
        sql &= vbCrLf & " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql &= vbCrLf & "  From partitadoppia"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " partitadoppia.IDConto = banca.IDContobancaAF "
        sql &= vbCrLf & " ) AS UtilizzoAF"

        sql &= vbCrLf & " from "
        sql &= vbCrLf & " banca "
        ' With no account chosen the WHERE is left out, so the capacity adds up every bank.
        If Not IsNt(Id_ContoBanca) Then

            sql &= vbCrLf & " where "
            sql &= vbCrLf & " idcontobanca =  " & CStr(Id_ContoBanca)
            sql &= vbCrLf & " or "
            sql &= vbCrLf & " idcontobancasbf =  " & CStr(Id_ContoBanca)
            sql &= vbCrLf & " or "
            sql &= vbCrLf & " idcontobancaaf =  " & CStr(Id_ContoBanca)

        End If
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim Totale As Decimal = 0

        While Not rrcd0.EOF

            ' With errors ignored, a failing field conversion skips that addition rather than
            ' stopping the loop.
            On Error Resume Next
            With rrcd0
                If Not IsNt(.Fields("FidoSbf").Value) Then Totale = Totale + .Fields("FidoSbf").Value
                If Not IsNt(.Fields("utilizzoSbf").Value) Then Totale = Totale - .Fields("utilizzoSbf").Value
            End With

            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        TotaleCapienza.Text = FormatNumber(Totale, 2)
        ' An empty date gets a fixed default so that CDate below has a value to convert.
        If IsNt(Data.Text) Then
            Data.Text = "31/12/2025"
        End If

        sql = "SELECT "
        sql &= vbCrLf & " sum(ImportoPagamento) as Totale "
        sql &= vbCrLf & "  From clientiriba"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " (Presentata =0 or Presentata is null)"

        Dim DataComodo As Date
        DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)) + 1)
        sql &= vbCrLf & " and DataScadenza < " & StringaData(DataComodo)
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Totale = 0
        ' SUM returns one row even when no receivable matches, with a null Totale; the ignored
        ' error then leaves Totale at zero.
        If Not rrcd0.EOF Then

            With rrcd0
                On Error Resume Next
                Totale = .Fields("Totale").Value
            End With

        End If

        rrcd0.Close()
        TotalePortafoglio.Text = FormatNumber(Totale, 2)
        ImportoEmissione.Text = Totale
        ' The capacity text is formatted with FormatNumber, so CDbl relies on the current culture
        ' to read it back.
        If Totale > CDbl(TotaleCapienza.Text) And Not IsNt(Id_ContoBanca) Then
            ImportoEmissione.Text = TotaleCapienza.Text
        End If

        ImportoEmissione.Text = FormatNumber(ImportoEmissione.Text, 2)
    End Sub

    ''' <summary>
    ''' Opens the bank form for the IdBanca in the hidden first column, after saving the grid
    ''' position that Ridimensiona restores.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            Me.Cursor = Cursors.AppStarting
            Id_banca = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
            TreatForms.LoadForm("banche", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Fills the account combo with banks that have a positive sbf account, showing NomeBanca and
    ''' using IDContobancasbf as the value.
    ''' </summary>
    Private Sub CaricaConti()
        On Error Resume Next
        sql = "select IDContobancasbf,"
        sql &= vbCrLf & " NomeBanca "
        sql &= vbCrLf & " from  banca where IDContobancasbf > 0 and not IDContobancasbf is null"
        sql &= vbCrLf & " ORDER BY  NomeBanca "
        CaricaCB(DCBItem, sql, "nomebanca", "IDContobancasbf")
        On Error Resume Next
        DCBItem.Refresh()
    End Sub
    ''' <summary>
    ''' Prints a distinta by rebuilding the view Estrazioneribadistinta over the ribadistinte rows
    ''' with the given number and date, then previewing the DistintaStampa report through Access.
    ''' The view is dropped with errors ignored, so a first run with no view still goes on to create
    ''' it.
    ''' </summary>
    Private Sub StampaDistintaRiba(ByRef numero As Integer, ByRef dataStampa As Date)
        'RICAVA LA LISTA di queste riba
        sql = " SELECT "
        sql &= vbCrLf & " *"
        sql &= vbCrLf & " FROM         "
        sql &= vbCrLf & " ribadistinte "
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " NumeroDistinta = " & numero
        sql &= vbCrLf & " and"
        sql &= vbCrLf & " dataDistinta = " & StringaData(dataStampa)
        On Error Resume Next
        EseguiSqlComm("drop view Estrazioneribadistinta ")

        On Error Resume Next
        EseguiSqlComm("create view [Estrazioneribadistinta] as (" & sql & ")")
        ' The view has to exist before RefreshLinks and the report run, since the report reads
        ' from it.
        RefreshLinks()
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "DistintaStampa", Access.AcView.acViewPreview)
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub RibaEmissione_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormRibaEmissione()
        CaricaConti()

        ' Starting with account 0 makes the first CalcolaTotale and the issue button act as if no
        ' account were chosen, until one is selected.
        Id_ContoBanca = 0
        ' Clears the issue flag on every receivable so that only the next Emissione run decides
        ' which rows are flagged.
        sql = "update clientiriba set emetti = 0"

        EseguiSqlComm(sql)
        On Error Resume Next
        sql = "SELECT "
        sql &= vbCrLf & " DataScadenza As Scadenza, "
        sql &= vbCrLf & " sum(ImportoPagamento) as Totale "
        sql &= vbCrLf & "  From clientiriba"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " Presentata =0 or Presentata is null"
        sql &= vbCrLf & "   group by DataScadenza"
        sql &= vbCrLf & " order by DataScadenza"
        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                ' Rows are grouped and ordered by due date, so the last row holds the latest open
                ' due date, which becomes the default date.
                .MoveLast()
                Data.Text = .Fields("scadenza").Value
            End If
            .Close()

        End With
        Ridimensiona()
    End Sub
    Private Sub RibaEmissione_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
    ''' <summary>
    ''' Rebuilds DataGrid1 from the bank query through a SqlClient connection, then sets up both
    ''' grids, translates headers and refreshes the totals. The column indices used below follow the
    ''' SELECT order: 0 IdBanca, 1-3 account ids, 4 NomeBanca, 5 FidoCassa, 6 UtilizzoCassa, 7
    ''' FidoSbfperc, 8 FidoSbf, 9 UtilizzoSbf, 10 FidoAFperc, 11 FidoAf, 12 UtilizzoAF. Reordering
    ''' the query changes which column gets each header and format.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "SELECT "
        sql &= vbCrLf & " IdBanca, "
        sql &= vbCrLf & " banca.IDContobanca,"
        sql &= vbCrLf & " banca.IDContobancasbf,"
        sql &= vbCrLf & " banca.IDContobancaaf,"
        sql &= vbCrLf & " NomeBanca, "
        sql &= vbCrLf & " FidoCassa,"
        sql &= vbCrLf & " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql &= vbCrLf & "  From partitadoppia"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " partitadoppia.IDConto = banca.IDContobanca ) AS UtilizzoCassa,"
        sql &= vbCrLf & " FidoSbfperc,"
        sql &= vbCrLf & " FidoSbf,"
        sql &= vbCrLf & " (SELECT cast(SUM((eurodepositi - EuroPrelievi))  AS decimal(18, 2))"
        sql &= vbCrLf & "  From partitadoppia"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " partitadoppia.IDConto = banca.IDContobancasbf"
        sql &= vbCrLf & " ) As UtilizzoSbf,"
        sql &= vbCrLf & " FidoAFperc,"
        sql &= vbCrLf & " FidoAf,"
        sql &= vbCrLf & " (SELECT cast(SUM((EuroPrelievi - eurodepositi))  AS decimal(18, 2))"
        sql &= vbCrLf & "  From partitadoppia"
        sql &= vbCrLf & "   WHERE"
        sql &= vbCrLf & " partitadoppia.IDConto = banca.IDContobancaAF "
        sql &= vbCrLf & " ) AS UtilizzoAF"

        sql &= vbCrLf & " from "
        sql &= vbCrLf & " banca "
        sql &= vbCrLf & " order by nomebanca"

        Apri_Cs()
        Elenco = New System.Data.DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())



        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim src As BindingSource = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = src
        If (Not (DataGrid1.DataSource Is Nothing)) Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell so every column can be
                ' filtered from its header.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19


        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(4).HeaderText = "Nome "
        DataGrid1.Columns(4).ReadOnly = True
        DataGrid1.Columns(4).Width = 350

        ' Columns 5 onward are amounts: right-aligned with two decimals; the percentage columns 7
        ' and 10 are then narrowed.
        For i = 5 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 110
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' The three account id columns stay loaded but hidden; they are not needed on screen.
        For i = 1 To 3
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Visible = False
        Next
        DataGrid1.Columns(7).Width = 70
        DataGrid1.Columns(7).HeaderText = "Sbf %"
        DataGrid1.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(10).Width = 70
        DataGrid1.Columns(10).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(5).HeaderText = "Fido Cassa"
        DataGrid1.Columns(6).HeaderText = "Cassa Utilizzo(-)"
        DataGrid1.Columns(8).HeaderText = "Fido Sbf"
        DataGrid1.Columns(9).HeaderText = "Sbf Utilizzo"
        DataGrid1.Columns(10).HeaderText = "Af %"
        DataGrid1.Columns(11).HeaderText = "Fido Af"
        DataGrid1.Columns(12).HeaderText = "Af Utilizzo"


        DataGrid2.Columns(0).Width = 100
        DataGrid2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(1).Width = 110

        DataGrid2.Columns(1).DefaultCellStyle.Format = "#,##0.00"


        TraduciFormDataGrid_RibaEmissione()
        ' Totals are computed after the grid is built, so they reflect the account and date set
        ' before Ridimensiona was called.
        CalcolaTotale()
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' Restores the position saved by DataGrid1_DoubleClick; with errors ignored, a saved row
        ' past the end of the refreshed grid is skipped.
        If Not IsNt(PosDgv1) Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1

            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    Private Sub ImportoEmissione_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImportoEmissione.Enter
        With ImportoEmissione
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ImportoEmissione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles ImportoEmissione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab normalises the amount through ControllaVirgola and formats it to two
        ' decimals; an empty field becomes 0,00.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            ' Err is cleared first so that only a failure in this conversion can keep the focus in
            ' the field; otherwise it moves on to the issue button.
            Err.Clear()
            If Not IsNt(ImportoEmissione.Text) Then
                ImportoConVirgola = ImportoEmissione.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoEmissione.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImportoEmissione.Text = FormatNumber(0, 2)
            End If
            If IsNt(Err.Number) Then

                Command2.Focus()
            Else
                ImportoEmissione.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub DataGrid2_Click(sender As Object, e As EventArgs) Handles DataGrid2.Click
        On Error Resume Next
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 resets the template and every existing row to the 19-pixel height set in
            ' Ridimensiona.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' Same F12 row-height reset as DataGrid1, applied to the second grid.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub
    Private Sub TraduciFormRibaEmissione()
        On Error Resume Next
        ' Labels follow the client language code; any code other than EN, ES, PO or FR falls
        ' through to the Italian texts.
        Select Case Id_LinguaClient
            Case "EN" : Label21.Text = "Submit Ri.Ba."
                lblLabels0.Text = "Due Date"
                lblLabels1.Text = "Account"
                lblLabels2.Text = "Disposal amount"
                lblLabels3.Text = "Total at Disposal"
                lblLabels4.Text = "Total Allowed"


            Case "ES" : Label21.Text = "Emisión Ri.Ba."
                lblLabels0.Text = "Fecha límite"
                lblLabels1.Text = "Cuenta"
                lblLabels2.Text = "Monto Presentación"
                lblLabels3.Text = "Cartera Total"
                lblLabels4.Text = "Capacidad total"

            Case "PO" : Label21.Text = "Emissão Ri.Ba."
                lblLabels0.Text = "Expiração"
                lblLabels1.Text = "Conta"
                lblLabels2.Text = "Montante Apresentação"
                lblLabels3.Text = "Carteira Total"
                lblLabels4.Text = "Capacidade total"

            Case "FR" : Label21.Text = "Emission Ri.Ba."
                lblLabels0.Text = "Date Limite"
                lblLabels1.Text = "Compte"
                lblLabels2.Text = "Montant Présentation"
                lblLabels3.Text = "Portefeuille total"
                lblLabels4.Text = "Capacité totale"

            Case Else : Label21.Text = "Emissione Ri.Ba."
                lblLabels0.Text = "Scadenza"
                lblLabels1.Text = "Conto"
                lblLabels2.Text = "Importo Presentazione"
                lblLabels3.Text = "Totale Portafoglio"


                lblLabels4.Text = "Totale Capienza"
        End Select


    End Sub
End Class
