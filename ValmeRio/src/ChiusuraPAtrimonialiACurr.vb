' Builds and posts currency closings of ledger balances for accounts of mastro 2 and 3. The user
' picks a project, a site when the project is 10000001, a closing date, a registration date, a
' description, an origin and a destination currency and a rate; CaricaChiusureNEW then fills a
' work table named from NomePc with net balances grouped from partitadoppia. Ridimensiona shows
' that table in the grid, and clicks, double clicks, Ctrl+X, Ctrl+Z and Command2 change each row's
' Spunta flag in the table and reload it. Command10 walks the flagged rows, hands each to
' ChiudiACurr or ChiudiAEuro, and reloads. Load must run first because it creates the table, and
' the shared sql text and rrcd recordsets are reused by several methods, so each recordset must be
' closed before another method reopens it.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports ADODB
#End Region
''' <summary>
''' Form Conversione Totali Transazioni
''' </summary>
Partial Friend Class ChiusuraPAtrimonialiACurr

    ''' <summary>
    ''' Set by Formatta_data to say whether the typed date could be read; Data_KeyPress and
    ''' Datareg_KeyPress stop on False.
    ''' </summary>
    Private valida As Boolean
    ''' <summary>
    ''' Replaced by a new command from cs on every Ridimensiona call and disposed there after the
    ''' grid table is loaded.
    ''' </summary>
    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' Grid row index saved before each reload; Ridimensiona selects this row again afterwards.
    ''' </summary>
    Private PosDgv1 As Integer
    ''' <summary>
    ''' First visible grid row saved with PosDgv1, so a reload keeps the scroll position the user
    ''' had.
    ''' </summary>
    Private PosStart1 As Integer
    ''' <summary>
    ''' Holds the text of the last query used to fill the grid.
    ''' </summary>
    Private StringaExportDataGrid1 As String

    Dim Risposta As Boolean
    ''' <summary>
    ''' Id of the chosen project; Load and the Delete key set it to 0, and most handlers test it
    ''' with IsNt and stop before doing any work. The value 10000001 turns on the site step.
    ''' </summary>
    Dim C_Progetto As Double
    Dim iii As Double
    ''' <summary>
    ''' Origin currency id; when set, CaricaChiusureNEW keeps only rows in this or the destination
    ''' currency and flags rows in this currency.
    ''' </summary>
    Dim C_ValutaOr As Double
    ''' <summary>
    ''' Destination currency id; rows already in this currency are copied to SaldoDare and
    ''' SaldoAvere without the rate and left out of the TDare and TAvere totals.
    ''' </summary>
    Dim C_ValutaDest As Double
    ''' <summary>
    ''' Currency returned by F_ValutaReport for the project; it decides which rate source the rate
    ''' suggestion uses.
    ''' </summary>
    Dim C_ValutaReport As Double
    ''' <summary>
    ''' IDTransazione of the work-table row being updated by the flag handlers.
    ''' </summary>
    Dim N_riga As Integer
    ''' <summary>
    ''' Site id used to filter the site list, the currency lists and the ledger rows on
    ''' idsedecompetenza; the Delete key resets it to 0.
    ''' </summary>
    Dim C_Sede As Double

    ' Barra Progressiva
    Dim PassiBarra As Double
    ''' <summary>
    ''' Decimal so fractional steps such as 12.5 add up without rounding before being assigned to
    ''' the progress bar.
    ''' </summary>
    Dim PosizioneBarra As Decimal
    ''' <summary>
    ''' Net euro amount of the row being posted, computed as europrelievi minus eurodepositi so it
    ''' has the opposite sign of the balance.
    ''' </summary>
    Dim Euro As Double
    ''' <summary>
    ''' Net currency amount of the row being posted, importoprelievi minus importodepositi.
    ''' </summary>
    Dim importo As Double
    ''' <summary>
    ''' Net report amount of the row being posted, AValuta minus DValuta.
    ''' </summary>
    Dim DValuta As Double
    ''' <summary>
    ''' Passed with Fine to every closing call in Command10 and then to P_AggiornaLocoSerie after
    ''' the loop.
    ''' </summary>
    Dim Inizio As Integer
    Dim Fine As Integer
    ''' <summary>
    ''' Reset to 0 before each closing call and shown in Nr_RecordT after it.
    ''' </summary>
    Dim nr_record As Double

    Dim y As Integer
    ''' <summary>
    ''' Origin and destination rates read while suggesting a value for TassoCambio.
    ''' </summary>
    Dim C_tassoOr As Double
    Dim C_tassoDes As Double
    Dim x As Integer

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Fills DCSede from elencosedi; when a project is set, the inner join keeps only sites that
    ''' appear as idsedecompetenza in that project's ledger rows, and the GROUP BY collapses the
    ''' repeats the join produces. The current C_Sede name is then shown.
    ''' </summary>
    Private Sub CaricaDcSedi()
        If IsNt(C_Sede) Then C_Sede = 0
        sql = "SELECT  "
        sql &= vbCrLf & " E.Idsede "
        sql &= vbCrLf & ", E.città "
        sql &= vbCrLf & " From elencosedi E"
        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " INNER JOIN Partitadoppia P on P.idsedecompetenza = E.idSede"
            sql &= vbCrLf & " Where P.idProgettorendiconto =" & C_Progetto
            sql &= vbCrLf & " GROUP BY "
            sql &= vbCrLf & " E.Idsede "
            sql &= vbCrLf & ", E.città "
        End If
        sql &= vbCrLf & " ORDER BY città"

        CaricaCB(DCSede, sql, "Città", "idsede")
        ' From here any error is skipped, so a failing name lookup still leaves the list loaded.
        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub
    ''' <summary>
    ''' Returns the currency balance (deposits minus withdrawals) in partitadoppia for project
    ''' 10000001 before the date in Data, matching account, currency, group and both sites of the
    ''' current rrcd1 record, plus badge and contact when that record has them. rrcd1 must be open
    ''' and positioned on a work-table row when this is called.
    ''' </summary>
    Private Function F_SaldoDare() As Double
        Dim Valore As Double = 0

        ' An empty date ends the function early, so it returns the default 0.
        If IsNt(Data.Text) Then Exit Function
        sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
        sql += vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql += vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql += vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql += vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql += vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql += vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value

        ' Single quotes in the badge are doubled so the text stays one SQL string literal.
        If Not IsNt(rrcd1.Fields("Badge").Value) Then sql += vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value, "'", "''") & "'"
        If Not IsNt(rrcd1.Fields("idContatto").Value) Then sql += vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        ' Strict less-than, so entries dated on the closing date itself are not counted.
        sql += vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(Data.Text))

        Dim rsT As New ADODB.Recordset
        rsT.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' No rows or a NULL sum leaves Valore at 0.
        If Not rsT.EOF Then
            If Not IsNt(rsT.Fields("Valore").Value) Then Valore = rsT.Fields("Valore").Value
        End If
        rsT.Close()

        F_SaldoDare = Valore
    End Function
    ''' <summary>
    ''' Same filter as F_SaldoDare, but sums the euro columns (Eurodepositi minus Europrelievi)
    ''' instead of the currency columns.
    ''' </summary>
    Private Function F_SaldoAvere() As Double
        Dim Valore As Double = 0

        ' An empty date returns 0 without querying.
        If IsNt(Data.Text) Then Exit Function
        sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"

        sql += vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql += vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql += vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql += vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql += vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql += vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value

        If Not IsNt(rrcd1.Fields("Badge").Value) Then sql += vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value, "'", "''") & "'"
        If Not IsNt(rrcd1.Fields("idContatto").Value) Then sql += vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        ' Only entries dated before the closing date are summed.
        sql += vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(Data.Text))

        Dim rsT As New ADODB.Recordset
        rsT.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rsT.EOF Then
            If Not IsNt(rsT.Fields("Valore").Value) Then Valore = rsT.Fields("Valore").Value
        End If
        rsT.Close()

        F_SaldoAvere = Valore
    End Function

    ''' <summary>
    ''' Reloads the grid from the work table joined to the account, group, currency and site tables.
    ''' Every later column setting uses fixed indexes from this SELECT: 0 id, 1 budget item, 2
    ''' account, 3 contact, 4 Spunta, 5 currency, 6 to 9 the four amounts, 10 and 11 DValuta and
    ''' AValuta, 12 and 13 SaldoDare and SaldoAvere, 14 to 21 ids, 22 and 23 site names, 24 badge.
    ''' Adding or moving a column shifts all of them.
    ''' </summary>
    Private Sub Ridimensiona()
        ' All errors in the reload are skipped, so a failed query leaves the old grid content in
        ' place.
        On Error Resume Next

        sql = "select IDTransazione,"
        sql += vbCrLf & "  gruppicoge.budgetitem ,"
        sql += vbCrLf & "  conti.nomeconto ,"
        sql += vbCrLf & "  contatti.NomeSocietà ,"
        ' Cast to Bit so the column loads as Boolean and the grid draws it as check boxes, which
        ' the Spunta click handler reads.
        sql += vbCrLf & " Cast (( " & NomeTabella & ".Spunta) as Bit) As Spunta ,"
        sql += vbCrLf & "  valute.descrizione ,"
        sql += vbCrLf & "  ImportoDepositi  ,"
        sql += vbCrLf & "  ImportoPrelievi  ,"
        sql += vbCrLf & "  EuroDepositi ,"
        sql += vbCrLf & "  EuroPrelievi , "
        sql += vbCrLf & "  DValuta ,"
        sql += vbCrLf & "  AValuta , "
        sql += vbCrLf & "  SaldoDare,"
        sql += vbCrLf & "  SaldoAvere,"
        sql += vbCrLf & NomeTabella & ".IdProgetto  ,"
        sql += vbCrLf & NomeTabella & ".idgruppo ,"
        sql += vbCrLf & NomeTabella & ".IDConto,"
        sql += vbCrLf & NomeTabella & ".IDContatto ,"
        sql += vbCrLf & NomeTabella & ".IdValuta,"
        sql += vbCrLf & NomeTabella & ".idprogettorendiconto ,"
        sql += vbCrLf & NomeTabella & ".IdSedeCompetenza,"
        sql += vbCrLf & NomeTabella & ".IdSedeAmm,"
        sql += vbCrLf & " E.città as Comp,"
        sql += vbCrLf & " EE.città as Field,"
        sql += vbCrLf & NomeTabella & ".badge"
        sql += vbCrLf & " from "
        sql += vbCrLf & NomeTabella
        ' Inner joins drop from the grid any work-table row whose account, group, currency or
        ' either site has no match; such rows still stay in the table, so totals and posting can
        ' include rows the grid does not show.
        sql += vbCrLf & "  inner join conti on "
        sql += NomeTabella & ".idconto = conti.idconto"
        ' Left join, so rows whose contact is 0 or missing in contatti still appear with an empty
        ' company name.
        sql += vbCrLf & "  left join contatti on "
        sql += NomeTabella & ".idcontatto = contatti.idcontatto"
        sql += vbCrLf & "  inner join gruppicoge on "
        sql += NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql += vbCrLf & "  inner join valute on "
        sql += NomeTabella & ".idValuta = valute.id"
        sql += vbCrLf & "  inner join Elencosedi E on "
        sql += NomeTabella & ".idsedecompetenza = E.idsede"
        sql += vbCrLf & "  inner join Elencosedi EE on "
        sql += NomeTabella & ".idsedeAmm = EE.idsede"

        sql += vbCrLf & " order by "
        sql += vbCrLf & "  gruppicoge.budgetitem ,"
        sql += vbCrLf & "  conti.nomeconto ,"
        sql += vbCrLf & "  contatti.NomeSocietà "

        Apri_Cs()
        Dim Tbl As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        Tbl.Clear()
        Tbl.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        ' Binding through a BindingSource gives the auto-filter header cells below a list they can
        ' filter.
        Dim bs As New BindingSource(Tbl, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter cell; rows filtered out this way
                ' are no longer in DataGrid1.Rows.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 18

        ' The connection is closed once the rows are in Tbl; the grid keeps working on that
        ' in-memory table.
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = False

        On Error Resume Next

        On Error Resume Next

        ' Columns 6 to 9 are editable, but edits change only the loaded DataTable; the totals and
        ' the posting read the work table.
        For i = 6 To 9
            DataGrid1.Columns(i).ReadOnly = False
        Next

        ' The id column is hidden but still read by name in the click handlers to build their
        ' UPDATE statements.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 90
        DataGrid1.Columns(2).Width = 200
        DataGrid1.Columns(3).Width = 200
        DataGrid1.Columns(4).Width = 70

        DataGrid1.Columns(6).Width = 100
        DataGrid1.Columns(7).Width = 100
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 100

        DataGrid1.Columns(DataGrid1.Columns.Count - 2).Width = 50
        DataGrid1.Columns(DataGrid1.Columns.Count - 1).Width = 50
        DataGrid1.Columns(6).HeaderText = "Saldo D Val"
        DataGrid1.Columns(7).HeaderText = "Saldo A Val"
        DataGrid1.Columns(8).HeaderText = "Saldo D €"
        DataGrid1.Columns(9).HeaderText = "Saldo A €"
        ' Columns 12 and 13 are SaldoDare and SaldoAvere, the converted balances computed in
        ' CaricaChiusureNEW.
        DataGrid1.Columns(12).HeaderText = "G/Conto Dare"
        DataGrid1.Columns(13).HeaderText = "G/Conto Avere"

        ' With 25 columns this hides indexes 14 to 21, the id columns; the two site names and the
        ' badge stay visible.
        For i = 14 To DataGrid1.Columns.Count - 4
            DataGrid1.Columns(i).Visible = False
        Next
        ' The last two columns, administrative site and badge, end up 120 wide, replacing the 50
        ' set above.
        For i = DataGrid1.Columns.Count - 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Width = 120
        Next


        For i = 6 To 9
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 12 To 13
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' DValuta and AValuta are formatted but kept hidden.
        For i = 10 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Visible = False
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Restores the row saved by the handlers before they called this method; an index past the
        ' end is skipped by the error handler.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Clears the project, both dates and the row id and empties the work table, unless the shared
    ''' Errore flag is already set.
    ''' </summary>
    Private Sub Prepara_inserimento()
        If Errore Then Exit Sub

        C_Progetto = 0
        Data.Text = ""
        DataReg.Text = ""
        DcProgettoL.Text = "Seleziona"
        N_riga = 0
        EseguiSqlComm("delete from " & NomeTabella)
        On Error Resume Next
        DcProgettoL.Focus()

    End Sub
    ''' <summary>
    ''' Clicking a cell in the Spunta column stores the new flag in the work table, then reloads the
    ''' grid and recomputes the totals; clicks on other columns, on headers, or with no project
    ''' chosen do nothing.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        Dim x As Integer
        On Error Resume Next
        If IsNt(C_Progetto) Then Exit Sub
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        Dim ColName As String = DataGrid1.Columns(e.ColumnIndex).Name

        Select Case LCase(ColName)

            Case Is = "spunta"
                ' ControllaCheckCell supplies the value written to spunta for the clicked row.
                x = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                ' Positions are saved before the reload so Ridimensiona can put the selection
                ' back.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                ' CurrentRow is the clicked row at this point, so its IDTransazione identifies the
                ' row to update.
                N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

                sql = "update " & NomeTabella & " set spunta = " & x
                sql &= vbCrLf & "  where idtransazione = " & N_riga
                EseguiSqlComm(sql)

                ' The reload must come before the totals only for the display; CalcolaTotali reads
                ' the table, not the grid.
                Ridimensiona()
                CalcolaTotali()
        End Select
    End Sub

    ''' <summary>
    ''' Shows totals of the flagged rows: TDare and TAvere are the currency deposits and withdrawals
    ''' of rows not in the destination currency, Balance is their difference, and Saldo is the sum
    ''' of SaldoAvere minus SaldoDare over all flagged rows. Example: flagged deposits 150 and
    ''' withdrawals 30 give TDare 150.00, TAvere 30.00, Balance 120.00. It opens and closes the
    ''' shared rrcd1, which must be closed on entry.
    ''' </summary>
    Private Sub CalcolaTotali()
        Dim x As Integer
        On Error Resume Next
        x = 0
        ' The labels start at 0.00 so that a NULL sum, for example when nothing is flagged, still
        ' shows zero.
        TDare.Text = FormatNumber(0, 2)
        TAvere.Text = FormatNumber(0, 2)
        Saldo.Text = FormatNumber(0, 2)
        Balance.Text = FormatNumber(0, 2)

        TDare.Text = FormatNumber(0, 2)
        TAvere.Text = FormatNumber(0, 2)
        Saldo.Text = FormatNumber(0, 2)
        Balance.Text = FormatNumber(0, 2)

        With rrcd1
            sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabella
            sql &= vbCrLf & " WHERE Spunta = 1 "
            ' Rows already in the destination currency are left out of TDare, TAvere and Balance.
            sql &= vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim Dare As Double = 0
            Dim Avere As Double = 0
            Dim TotDare As Double = 0
            If Not .EOF Then

                If Not IsDBNull(rrcd1.Fields("dare").Value) Then
                    TotDare = rrcd1.Fields("dare").Value
                    Dare = rrcd1.Fields("dare").Value
                    TDare.Text = FormatNumber(TotDare, 2)
                End If
                If Not IsDBNull(rrcd1.Fields("avere").Value) Then
                    Avere = rrcd1.Fields("avere").Value
                    TAvere.Text = FormatNumber(Avere, 2)
                End If

            End If

            ' With no matching rows both parts stay 0, so Balance shows 0.00.
            Dare = TotDare - Avere
            Balance.Text = FormatNumber(Dare, 2)
            .Close()
        End With

        ' SALDO TOTALE 2
        With rrcd1
            ' No currency filter here, so rows in the destination currency count in Saldo.
            sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabella
            sql &= vbCrLf & " WHERE Spunta = 1 "

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(rrcd1.Fields("Saldo").Value) Then
                    Saldo.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
                End If

            End If

            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Grid keys: F12 resets row heights, Ctrl+[ or F3 shows the help text, Ctrl+X clears every
    ''' listed row's flag and Ctrl+Z sets it, each after a Yes answer, followed by a reload and a
    ''' recount.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData divided by &H10000 keeps only the modifier bits: Shift gives 1, Control 2, Alt
        ' 4, added up when combined.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim sSql As String
        Dim SecondTable As String

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        Else

            On Error Resume Next
            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' And binds tighter than Or, so this is (Ctrl and [) or F3 alone.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())
            Else

                If eventArgs.Control And eventArgs.KeyCode = Keys.X Then

                    If MsgBox(S_Ask_UnFlagtAll, vbYesNo + vbQuestion) = MsgBoxResult.No Then Exit Sub
                    C_rig = 0
                    ' Walks the rows the grid lists, one UPDATE per row keyed by IDTransazione, so
                    ' rows hidden by a column filter or dropped by the grid's joins keep their
                    ' flag; Command2 instead clears the whole table.
                    Do Until C_rig = DataGrid1.Rows.Count
                        DataGrid1.Rows(C_rig).Selected = True
                        N_riga = DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                        DataGrid1.Rows(C_rig).Selected = True
                        sql = "update " & NomeTabella & " set spunta = 0 where idtransazione = " & N_riga
                        EseguiSqlComm(sql)
                        DataGrid1.Rows(C_rig).Selected = True
                        C_rig = C_rig + 1
                    Loop

                    ' The reload picks up the new flags before the totals are recomputed.
                    Ridimensiona()
                    TDare.Text = FormatNumber(0, 2)
                    TAvere.Text = FormatNumber(0, 2)
                    Saldo.Text = FormatNumber(0, 2)
                    Balance.Text = FormatNumber(0, 2)

                    CalcolaTotali()

                End If

                If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                    If MsgBox(S_Ask_FlagAll, vbYesNo + vbQuestion) = MsgBoxResult.No Then Exit Sub
                    C_rig = 0
                    ' Same walk as Ctrl+X, setting the flag to 1 on every listed row.
                    Do Until C_rig = DataGrid1.Rows.Count
                        DataGrid1.Rows(C_rig).Selected = True
                        N_riga = DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                        sql = "update " & NomeTabella & " set spunta = 1 where idtransazione = " & N_riga
                        EseguiSqlComm(sql)
                        DataGrid1.Rows(C_rig).Selected = True
                        C_rig = C_rig + 1
                    Loop
                    Ridimensiona()
                    CalcolaTotali()

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen project, reloads its report currency and clears both dates so they are
    ''' defaulted again; project 10000001 moves on to the site list, any other project to the
    ''' closing date.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted

        If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)

        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_ValutaReport = F_ValutaReport(C_Progetto)
        Data.Text = ""
        DataReg.Text = ""
        If C_Progetto = 10000001 Then
            DCSede.Focus()
        Else
            Data.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Shows the title of the stored project and selects it so typing replaces it.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        If IsNt(C_Progetto) Then C_Progetto = 0
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcProgettoL.Select(0, Len(DcProgettoL.Text))
    End Sub

    ''' <summary>
    ''' Enter routes focus the same way a committed selection does, and only when a project is set.
    ''' </summary>
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress

        If Asc(eventArgs.KeyChar) = 13 Then

            If Not IsNt(C_Progetto) Then
                If C_Progetto = 10000001 Then
                    DCSede.Focus()
                Else

                    Data.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The date step needs a project; an empty date defaults to 31 December of the year of
    ''' F_DataEsercizio.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        If IsNt(C_Progetto) Then DcProgettoL.Focus() : Exit Sub
        If IsNt(Data.Text) Then Data.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
        Data.Select(0, Len(Data.Text))

    End Sub
    ''' <summary>
    ''' On Enter the text goes through Formatta_data, which rewrites Val_Data and sets valida; an
    ''' invalid date keeps the focus here, a valid one is written back and DataReg is reset to year
    ''' end, replacing anything typed there.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    Data.Select(0, Len(Data.Text))
                    Data.Focus()
                    Exit Sub
                End If
                Data.Text = Val_Data
                DataReg.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)

                DataReg.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double click flips the current row's flag in the work table and reloads, then shows totals
    ''' of its own: TDare and TAvere are the euro deposits and withdrawals of flagged rows, Saldo
    ''' their difference, and Balance the euro difference over all rows. These differ from the
    ''' currency-based totals of CalcolaTotali.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Sets the shared Errore flag, which Prepara_inserimento and Command10 also use.
        If IsNt(C_Progetto) Then Errore = True : MsgBox(S_SelProj) : Exit Sub

        N_riga = DataGrid1.Rows(PosDgv1).Cells("idtransazione").Value

        ' A cell that IsNt treats as empty is set to 1; any other value is cleared to 0.
        If IsNt(DataGrid1.Rows(PosDgv1).Cells("Spunta").Value) Then
            ' Eseguiamo l'upadate da null a 1 -----------------------------
            sql = "update " & NomeTabella & " set spunta = 1 where idtransazione = " & N_riga
            EseguiSqlComm(sql)
            Ridimensiona()
        Else
            ' Eseguiamo l'upadate da 1 a null ----------------------------
            sql = "update " & NomeTabella & " set spunta = 0 where idtransazione = " & N_riga
            EseguiSqlComm(sql)

            Ridimensiona()
        End If

        TDare.Text = FormatNumber(0, 2)
        TAvere.Text = FormatNumber(0, 2)
        Saldo.Text = FormatNumber(0, 2)
        Balance.Text = FormatNumber(0, 2)

        With rrcd1
            ' not spunta = 0 selects the flagged rows of the bit column.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabella & " where not spunta = 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(rrcd1.Fields("dare").Value) Then TDare.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
                If Not IsNt(rrcd1.Fields("avere").Value) Then TAvere.Text = FormatNumber(rrcd1.Fields("avere").Value, 2)
                ' The labels are read back with CDbl, which parses what FormatNumber wrote in the
                ' same culture; example: 1,200.50 and 200.00 give 1,000.50.
                Saldo.Text = FormatNumber(CDbl(TDare.Text) + 0 - (CDbl(TAvere.Text) + 0), 2)
            End If
            .Close()
        End With

        With rrcd1
            ' No WHERE clause: Balance covers every row of the work table, flagged or not.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(rrcd1.Fields("dare").Value) Then Balance.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
                ' Balance already holds the deposits here, so subtracting withdrawals leaves the
                ' net; with NULL deposits it still shows 0.00 minus withdrawals.
                If Not IsNt(rrcd1.Fields("avere").Value) Then _
                    Balance.Text = FormatNumber(CDbl(Balance.Text) + 0 - rrcd1.Fields("avere").Value, 2)
            End If
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Like Data_Enter: needs a project and defaults an empty registration date to 31 December of
    ''' the year of F_DataEsercizio.
    ''' </summary>
    Private Sub Datareg_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter

        If IsNt(C_Progetto) Then DcProgettoL.Focus() : Exit Sub
        If IsNt(C_Progetto) Then DcProgettoL.Focus() : Exit Sub

        If IsNt(DataReg.Text) Then DataReg.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
        DataReg.Select(0, Len(DataReg.Text))

    End Sub

    ''' <summary>
    ''' On Enter the registration date is normalised, then ControllaDate checks it for the project
    ''' with the date passed as both bounds; a bad date shows S_WrongDate and moves to Data, a good
    ''' one moves to Descrizione.
    ''' </summary>
    Private Sub Datareg_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then

            If Not IsNt(DataReg.Text) Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    DataReg.Select(0, Len(DataReg.Text))
                    DataReg.Focus()
                    GoTo L0
                Else

                    DataReg.Text = Val_Data
                    If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then
                        MsgBox(S_WrongDate())
                        Data.Focus()
                        GoTo L0
                    End If
                End If
                Descrizione.Focus()
            End If
        End If
' KeyAscii is only set from the pressed key here, so the Enter is never marked handled by this
' method.
L0:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen site and reloads its name from elencosedi before moving to the date.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted

        If DCSede.SelectedValue Is Nothing Then Exit Sub

        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

        If Not IsNt(C_Sede) Then
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The site step applies only to project 10000001; for any other project focus moves straight
    ''' on to Data.
    ''' </summary>
    Private Sub DCSede_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter

        If C_Progetto <> 10000001 Then Data.Focus()

        With DCSede
            DCSede.Select(0, Len(DCSede.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter moves on to the date only when a site is stored.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress

        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Sede) Then
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Data.Focus()
            End If
        End If
    End Sub

    Private Sub Descrizione_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            Descrizione.Select(0, Len(Descrizione.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter or Tab is consumed and moves to the origin currency list.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            DCOr.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Fills the project and currency lists, ticks Check2 when F_UsaCaEconomico says so, translates
    ''' the labels, then recreates the work table. Closes the form when either transit account is
    ''' missing.
    ''' </summary>
    Private Sub ChiusuraPAtrimonialiaCurr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        C_Progetto = 0
        nr_record = 0
        CaricaCB(DcProgettoL, "SELECT ID, titolobreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCBValute(DCOr)
        CaricaCBValute(DcDest)

        ' Resume Next stays in force for the rest of this method, so the DROP below failing on a
        ' missing table does not stop the load.
        On Error Resume Next
        If F_UsaCaEconomico() Then Check2.CheckState = System.Windows.Forms.CheckState.Checked

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormChiusuraPAtrimonialiACurr()
        CaricaDcSedi()

        ' The table name is built from NomePc, so each machine works in its own table; every query
        ' in this class reads this shared name.
        NomeTabella = "ChiusuraOng" & NomePc

        cn.Execute("drop table " & NomeTabella)


        ' Schema the rest of the class relies on, including the column order Ridimensiona selects.
        sql = "CREATE TABLE [" & NomeTabella & "] ("
        sql += vbCrLf & "  [IDTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql += vbCrLf & " ,  [idgruppo] [int] NULL "
        sql += vbCrLf & " ,  [IDConto] [int] NULL "
        sql += vbCrLf & " ,  [IDContatto] [int] NULL "
        sql += vbCrLf & " ,  [IdValuta] [int] NULL "
        sql += vbCrLf & " ,  [ImportoDepositi] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [ImportoPrelievi] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [EuroDepositi] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [EuroPrelievi] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [DValuta] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [AValuta] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql += vbCrLf & " ,  [IdProgetto] [int] NULL "
        ' Spunta is a non-null bit, so a row is always either flagged (1) or not (0).
        sql += vbCrLf & " ,  [Spunta] [Bit] not NULL default '0' "
        sql += vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql += vbCrLf & " ,  [IdSedeAmm] [int] NULL"
        sql += vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"
        sql += vbCrLf & " ,  [Badge] nvarchar(20) NULL"
        sql += vbCrLf & " ,  [IdValutaDest] [int] NULL "
        sql += vbCrLf & ") "
        EseguiSqlComm(sql)
        ' Both transit accounts must exist before any closing can be posted; without them the form
        ' closes here.
        If IsNt(F_IdContoTransitorioE()) Then MsgBox(S_WarnTransitorioEco()) : Me.Close() : Exit Sub
        If IsNt(F_IdContoTransitorio()) Then MsgBox(S_WarnTransitorioPatr()) : Me.Close() : Exit Sub

    End Sub

    ''' <summary>
    ''' Keeps the grid filling the form with fixed margins and the title label across the full
    ''' width.
    ''' </summary>
    Private Sub ChiusuraPAtrimonialiaCurr_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        DataGrid1.Height = Me.Height - DataGrid1.Top - 45
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
    End Sub

    Private Sub ChiusuraPAtrimonialiaCurr_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub


    ''' <summary>
    ''' After a Yes answer clears the flag on every row of the work table, including rows hidden by
    ''' a filter, reloads, and resets the totals to 0.00 without a recount.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        If MsgBox(S_Ask_UnFlagtAll, vbYesNo + vbQuestion) = MsgBoxResult.No Then Exit Sub

        sql = "update " & NomeTabella & " set spunta = 0"
        EseguiSqlComm(sql)
        Ridimensiona()
        TDare.Text = FormatNumber(0, 2)
        TAvere.Text = FormatNumber(0, 2)
        Saldo.Text = FormatNumber(0, 2)
        Balance.Text = FormatNumber(0, 2)
        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Resets the shared N_transizione and Sede_Passaggio values before closing the form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' Posts the flagged rows. After the confirmation it checks, in order, project, both
    ''' currencies, description, registration date, closing date, ControllaDate, and a site when the
    ''' project is 10000001; the first failure stops it. Each flagged row in another currency goes
    ''' to ChiudiACurr; a row already in the destination currency goes to ChiudiAEuro only when its
    ''' euro amount is non-zero and its two sites differ.
    ''' </summary>
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click

        If MsgBox(S_Sicuro, vbYesNo + vbQuestion) = MsgBoxResult.No Then Exit Sub

        If IsNt(C_Progetto) Then Errore = True : MsgBox(S_SelProj) : Exit Sub
        If IsNt(C_ValutaOr) Then Errore = True : MsgBox(S_SelCurr) : Exit Sub
        If IsNt(C_ValutaDest) Then Errore = True : MsgBox(S_SelCurr) : Exit Sub
        If IsNt(Descrizione.Text) Then Descrizione.Focus() : Exit Sub
        If IsNt(DataReg.Text) Then DataReg.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        If Not IsDate(DataReg.Text) Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
        If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then Errore = True : Data.Focus() : Exit Sub
        If IsNt(C_Sede) And C_Progetto = 10000001 Then DCSede.Focus() : Exit Sub
        ProgressBar1.Visible = True
        Dim Saldo As Double
        ' Reads the work table, so rows the grid does not list but that are flagged are posted
        ' too.
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True
            PassiBarra = 0
            PosizioneBarra = 0
            ' RecordCount is read after MoveLast, then the cursor goes back to the first row
            ' before the loop.
            rrcd0.MoveLast()
            ' Step per row; example: Maximum 100 and 8 rows give 12.5.
            PassiBarra = (ProgressBar1.Maximum) / rrcd0.RecordCount
            ' Ripristina posizione cursore
            rrcd0.MoveFirst()
        End If

        Do While Not rrcd0.EOF

            ' From here any failing statement in a row is skipped and the loop carries on with the
            ' next step.
            On Error Resume Next


            ' Saldo keeps the converted balance sign (Avere minus Dare), while the three amounts
            ' below are withdrawals minus deposits, the reverse of the stored balance.
            Saldo = rrcd0.Fields("SaldoAvere").Value - rrcd0.Fields("SaldoDare").Value
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
            nr_record = 0

            Dim C_SedeCompetenza As Double = rrcd0.Fields("IdSedeCompetenza").Value
            Dim C_Valuta As Double = rrcd0.Fields("IdValuta").Value
            ' A row whose currency differs from the destination is closed into it with the balance
            ' converted at the rate stored in SaldoDare and SaldoAvere.
            If C_Valuta <> C_ValutaDest Then
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                ' The shared rrcd4 is reopened on partitadoppia, filtered to idtransazione 0,
                ' right before each closing call.
                rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ChiudiACurr(C_SedeCompetenza, C_SedeCompetenza, C_Valuta, C_ValutaDest, _
                                                        importo, Saldo, Euro, DValuta, CDate(Data.Text), _
                                                        CDate(DataReg.Text), Descrizione.Text, Me.Name, _
                                                        nr_record, _
                                                        CBool(CDbl(Check2.CheckState)), Inizio, Fine)

                Nr_RecordT.Text = nr_record
            Else
                ' Same-currency rows are posted only when they carry a euro amount and belong to
                ' different administrative and competence sites.
                If Not Euro = 0 And Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then
                    If Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then
                        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        ChiudiAEuro(C_SedeCompetenza, C_SedeCompetenza, C_Valuta, _
                                   importo, Euro, DValuta, CDate(Data.Text), CDate(DataReg.Text), _
                                   Descrizione.Text, Me.Name, nr_record, CBool(CDbl(Check2.CheckState)), Inizio, Fine)
                        Nr_RecordT.Text = nr_record
                    End If
                End If

            End If

            ' Advances the bar and wraps to 0 when the next step would reach Maximum; with a step
            ' of 12.5 it goes up to 87.5 and then back to 0.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then PosizioneBarra += PassiBarra Else PosizioneBarra = 0
            ProgressBar1.Value = PosizioneBarra

            rrcd0.MoveNext()
        Loop
        Close_rrcd()
        ' Called once after the loop with the Inizio and Fine values left by the closing calls.
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        ProgressBar1.Visible = False
        ' Rebuilds the work table from the ledger so the grid reflects what was just written.
        CaricaChiusureNEW()
    End Sub
    ''' <summary>
    ''' Rebuilds the work table: it empties it, inserts the net balances grouped from partitadoppia,
    ''' moves negative balances to the opposite column, flags rows by rule, converts the flagged
    ''' balances at TassoCambio, shows the totals and reloads the grid. It needs a project and a
    ''' closing date and returns silently without either.
    ''' </summary>
    Private Sub CaricaChiusureNEW()
        If IsNt(C_Progetto) Then Exit Sub

        If IsNt(Data.Text) Then Exit Sub

        ' Until the handler change below, errors are skipped.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor


        Dim DataDiChiusura As Date
        DataDiChiusura = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)))

        Me.Cursor = Cursors.AppStarting

        ' The table is emptied first, so every call starts from nothing and earlier flags are
        ' lost.
        sql = "Delete from " & NomeTabella
        cn.Execute(sql)

        sql = "INSERT INTO " & NomeTabella & " ("
        sql &= vbCrLf & "   idgruppo"
        sql &= vbCrLf & "  , IDConto"
        sql &= vbCrLf & "  , IDContatto"
        sql &= vbCrLf & "  , IdValuta"
        sql &= vbCrLf & "  , ImportoDepositi"
        sql &= vbCrLf & "  , ImportoPrelievi"
        sql &= vbCrLf & "  , EuroDepositi"
        sql &= vbCrLf & "  , EuroPrelievi"
        sql &= vbCrLf & "  , DValuta"
        sql &= vbCrLf & "  , AValuta"
        sql &= vbCrLf & "  , SaldoDare"
        sql &= vbCrLf & "  , SaldoAvere"
        sql &= vbCrLf & "  , IdProgetto"
        sql &= vbCrLf & "  , Spunta"
        sql &= vbCrLf & "  , idprogettorendiconto"
        sql &= vbCrLf & "  , IdSedeAmm"
        sql &= vbCrLf & "  , IdSedeCompetenza"
        sql &= vbCrLf & "  , IdValutaDest"
        sql &= vbCrLf & "  , Badge"
        sql &= vbCrLf & ") "

        sql &= vbCrLf & "SELECT"
        sql &= vbCrLf & " partitadoppia.IDgruppo, "
        sql &= vbCrLf & " partitadoppia.IDConto, "
        sql &= vbCrLf & " partitadoppia.IDContatto, "
        sql &= vbCrLf & " partitadoppia.IDValuta, "
        ' Each net balance lands in the Depositi column with Prelievi set to 0; the sign is sorted
        ' out by the updates below.
        sql &= vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql &= vbCrLf & " 0, "
        sql &= vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql &= vbCrLf & " 0, "
        sql &= vbCrLf & " SUM(partitadoppia.DValuta - partitadoppia.AValuta) AS [SaldoReport],"
        sql &= vbCrLf & " 0, "
        sql &= vbCrLf & " 0, "
        sql &= vbCrLf & " 0, "
        sql &= vbCrLf & " partitadoppia.IdProgetto, "
        sql &= vbCrLf & " 0, "
        sql &= vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql &= vbCrLf & " partitadoppia.IDsedeamm, "
        sql &= vbCrLf & " partitadoppia.IDsedecompetenza, "
        ' IdValutaDest holds the destination currency, or 0 when none is chosen.
        If Not IsNt(C_ValutaDest) Then
            sql &= vbCrLf & C_ValutaDest & " , "
        Else
            sql &= vbCrLf & " 0, "
        End If
        sql &= vbCrLf & " partitadoppia.badge "
        sql &= vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "

        sql &= vbCrLf & " where "
        Val_Data = DateSerial(Year(DataDiChiusura), Month(DataDiChiusura), Day(DataDiChiusura))

        sql &= vbCrLf & " ("

        ' BETWEEN includes both ends, so entries dated on the closing date count.
        sql &= vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql &= vbCrLf & " and " & StringaData(DataDiChiusura)

        If Not IsNt(C_Progetto) Then

            sql &= vbCrLf & " and "
            sql &= vbCrLf & " idprogettorendiconto = "
            sql &= C_Progetto
        End If

        ' The site filter applies to the competence site only.
        If Not IsNt(C_Sede) Then
            sql &= vbCrLf & "       and idsedecompetenza=" & C_Sede
        End If

        sql &= vbCrLf & " )"

        sql &= vbCrLf & " and "
        ' Only accounts with idmastro 2 or 3 are taken.
        sql &= vbCrLf & " ( conti.idmastro between 2 and 3 "
        sql &= vbCrLf & " ) "

        ' Entries on the listed accounts, each looked up by its function, are left out of the
        ' balances.
        sql &= vbCrLf & " and NOT ("
        sql &= vbCrLf & " partitadoppia.IDConto =  " & F_ContoInvii()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfers()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonor()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoProventiDonor()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoPrestitiAProgetti()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiDaloco()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiTraloco()
        sql &= vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoIntroiti()

        sql &= vbCrLf & " ) "

        ' With no origin currency all currencies are taken; with one, only the origin and, when
        ' set, the destination.
        If Not IsNt(C_ValutaOr) Then
            sql &= vbCrLf & "       and (idValuta=" & C_ValutaOr
            If Not IsNt(C_ValutaDest) Then
                sql &= vbCrLf & "       OR idValuta=" & C_ValutaDest

            End If
            sql &= vbCrLf & " ) "
        End If

        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " partitadoppia.IDgruppo, "
        sql &= vbCrLf & " partitadoppia.badge, "
        sql &= vbCrLf & " partitadoppia.IDConto, "
        sql &= vbCrLf & " partitadoppia.IDContatto, "
        sql &= vbCrLf & " partitadoppia.IDValuta, "
        sql &= vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql &= vbCrLf & " partitadoppia.IDsedeamm, "
        sql &= vbCrLf & " partitadoppia.IdProgetto, "
        sql &= vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' Groups whose euro balance nets to zero are dropped even when their currency balance is
        ' not; example: 50 in currency and 0 in euro is left out.
        sql &= vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"
        cn.Execute(sql)
        ProgressBar1.Visible = False


        ' Mette gli idcontatto a 0 dove mancano
        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql &= vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)
        ' Cancella i saldi a zero
        sql = "delete from " & NomeTabella & " where"
        sql &= vbCrLf & " importodepositi = 0 "
        sql &= vbCrLf & " and importoprelievi = 0"
        sql &= vbCrLf & " and eurodepositi = 0"
        sql &= vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        ' Each pair copies a negative value, negated, into the opposite column and only then
        ' zeroes it; reversing the pair would find nothing to copy. Example: importodepositi -250
        ' becomes importoprelievi 250 and importodepositi 0.
        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " ImportoPrelievi =importodepositi *-1 "
        sql &= vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " importodepositi =0 "
        sql &= vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        ' Same two-step move for the euro columns.
        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " Europrelievi =eurodepositi *-1 "
        sql &= vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " eurodepositi =0 "
        sql &= vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)


        ' Same two-step move from DValuta to AValuta.
        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " AValuta =DValuta *-1 "
        sql &= vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " DValuta =0 "
        sql &= vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabella & "  SET"

        ' AND binds tighter than OR: a row is flagged when it is in the origin currency and its
        ' account is not a mastro 3 account with idgruppi like 'C.IV.%', or, in any currency, when
        ' its two sites differ and its account is not a mastro 3 account with idgruppi like
        ' 'C.IV.%.1'.
        sql &= vbCrLf & " Spunta =1 "
        sql &= vbCrLf & " WHERE IdValuta = " & C_ValutaOr
        sql &= vbCrLf & " and not exists (select IdConto from conti "
        sql &= vbCrLf & " where idconto = " & NomeTabella & ".idconto"
        sql &= vbCrLf & " and idgruppi like 'C.IV.%' and idmastro = 3"
        sql &= vbCrLf & " )"
        sql &= vbCrLf & " OR (NOT idSedeamm = idsedecompetenza"
        sql &= vbCrLf & " and not exists (select IdConto from conti "
        sql &= vbCrLf & "                  where idconto = " & NomeTabella & ".idconto"
        sql &= vbCrLf & "                  and idgruppi like 'C.IV.%.1' and idmastro = 3"
        sql &= vbCrLf & "                  )"
        sql &= vbCrLf & " )"
        cn.Execute(sql)

        ' Calcola i saldi
        Dim TassoDest As Double
        Dim TassoDestStringa As String
        ' An empty or non-numeric rate fails this conversion; the error is skipped and TassoDest
        ' stays 0, so the converted balances below become 0.
        TassoDest = TassoCambio.Text

        TassoDestStringa = TassoDest

        ' The rate is turned into text with a dot decimal so SQL reads it as a number; example:
        ' 1.5 shown as 1,5 in a comma culture becomes 1.5 in the statement.
        TassoDestStringa = Replace(TassoDest, ",", ".")

        ' From here an error shows its message, saves the failing sql with SalvaInTxtComando and
        ' resumes at the next statement.
        On Error GoTo L0
        ' Saldi in Dare
        sql = "UPDATE  " & NomeTabella & "  SET"
        ' Converted balance rounded to cents; example: 1000.00 at rate 1.500000 gives 1500.00.
        ' Only rows flagged at this point get it, so a row flagged later keeps the 0 inserted
        ' above until this method runs again.
        sql &= vbCrLf & " SaldoDare = Round(ImportoDepositi *" & TassoDestStringa & ",2)"
        sql &= vbCrLf & " WHERE Spunta = 1 "
        sql &= vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest

        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " SaldoAvere = Round(ImportoPrelievi *" & TassoDestStringa & ",2)"
        sql &= vbCrLf & " WHERE Spunta = 1 "
        sql &= vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest

        cn.Execute(sql)
        ' Rows already in the destination currency are copied without the rate.
        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " SaldoDare = ImportoDepositi "
        sql &= vbCrLf & " WHERE Spunta = 1 "
        sql &= vbCrLf & " AND  IdValuta =  " & C_ValutaDest
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabella & "  SET"
        sql &= vbCrLf & " SaldoAvere = ImportoPrelievi "
        sql &= vbCrLf & " WHERE Spunta = 1 "
        sql &= vbCrLf & " AND   IdValuta =  " & C_ValutaDest
        cn.Execute(sql)

        TDare.Text = FormatNumber(0, 2)
        TAvere.Text = FormatNumber(0, 2)
        Saldo.Text = FormatNumber(0, 2)
        Balance.Text = FormatNumber(0, 2)

        ' Same totals as CalcolaTotali, written out again here; a change to one should be made to
        ' both.
        With rrcd1
            sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabella
            sql &= vbCrLf & " WHERE Spunta = 1 "
            sql &= vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim Dare As Double = 0
            Dim Avere As Double = 0
            Dim TotDare As Double = 0
            If Not .EOF Then

                If Not IsDBNull(rrcd1.Fields("dare").Value) Then
                    TotDare = rrcd1.Fields("dare").Value
                    Dare = rrcd1.Fields("dare").Value
                    TDare.Text = FormatNumber(TotDare, 2)
                End If
                If Not IsDBNull(rrcd1.Fields("avere").Value) Then
                    Avere = rrcd1.Fields("avere").Value
                    TAvere.Text = FormatNumber(Avere, 2)
                End If

            End If

            Dare = TotDare - Avere
            Balance.Text = FormatNumber(Dare, 2)
            .Close()
        End With

        ' SALDO TOTALE 2
        With rrcd1
            sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabella
            sql &= vbCrLf & " WHERE Spunta = 1 "

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(rrcd1.Fields("Saldo").Value) Then
                    Saldo.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
                End If

            End If

            .Close()
        End With

        Me.Cursor = Cursors.Default
        ' The grid is reloaded only after all updates, so it shows the final flags and balances.
        Ridimensiona()
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the origin list with currencies used in the project's ledger rows, limited to the
    ''' chosen administrative site when there is one, then shows the stored origin's name.
    ''' </summary>
    Private Sub CaricaDcValute()
        If IsNt(C_Progetto) Then Exit Sub

        If IsDBNull(C_ValutaOr) Then C_ValutaOr = 0
        If IsDBNull(C_ValutaDest) Then C_ValutaDest = 0
        sql = "SELECT  "
        sql &= vbCrLf & " V.id AS ID "
        sql &= vbCrLf & ", V.descrizione  AS descr"
        sql &= vbCrLf & " From valute V"
        If Not IsNt(C_Progetto) Then
            sql &= vbCrLf & " Where exists (Select idValuta from Partitadoppia P"
            sql &= vbCrLf & " Where idValuta= V.id and  P.idProgettorendiconto =" & C_Progetto
            If Not IsNt(C_Sede) Then sql &= vbCrLf & " AND P.idSedeamm =" & C_Sede
            sql &= vbCrLf & ")"
        End If
        sql &= vbCrLf & " ORDER BY V.descrizione"
        CaricaCB(DCOr, sql, "Descr", "id")
        On Error Resume Next
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)

    End Sub
    ''' <summary>
    ''' The origin list is rebuilt on every entry, so it follows the current project and site.
    ''' </summary>
    Private Sub DCOr_Enter(sender As Object, e As EventArgs) Handles DCOr.Enter
        If IsNt(C_Progetto) Then Exit Sub
        CaricaDcValute()
        DCOr.Select(0, Len(DCOr.Text))
    End Sub
    ''' <summary>
    ''' Enter moves on to the destination currency.
    ''' </summary>
    Private Sub DcOr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCOr.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            DcDest.Focus()
        End If
    End Sub

    Private Sub DcOr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DCOr.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Rebuilds the destination list on every entry from the project's ledger rows, limited to the
    ''' chosen administrative site when there is one, then shows the stored destination's name.
    ''' </summary>
    Private Sub DcDest_Enter(sender As Object, e As EventArgs) Handles DcDest.Enter
        If IsNt(C_Progetto) Then Exit Sub
        If IsDBNull(C_ValutaOr) Then C_ValutaOr = 0
        If IsDBNull(C_ValutaDest) Then C_ValutaDest = 0
        sql = "SELECT  "
        sql &= vbCrLf & " V.id "
        sql &= vbCrLf & ", V.descrizione "
        sql &= vbCrLf & " From valute V"
        sql &= vbCrLf & " INNER JOIN Partitadoppia P on P.idValuta = V.id"
        sql &= vbCrLf & " Where "
        sql &= vbCrLf & " (( P.idProgettorendiconto = " & C_Progetto
        If Not IsNt(C_Sede) Then sql &= vbCrLf & " AND P.idSedeamm =" & C_Sede

        ' Currency 1001 is always listed, and the origin currency never is. GROUP BY removes the
        ' repeats produced by the join.
        sql &= vbCrLf & ") OR  V.id = 1001) "
        sql &= vbCrLf & " And not V.id = " & C_ValutaOr
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " V.id "
        sql &= vbCrLf & ", V.descrizione "
        sql &= vbCrLf & " ORDER BY V.descrizione"
        CaricaCB(DcDest, sql, "descrizione", "id")
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)
        DcDest.Select(0, Len(DcDest.Text))
    End Sub

    ''' <summary>
    ''' Enter moves to the rate only when an origin currency is set.
    ''' </summary>
    Private Sub DcDest_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DcDest.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNt(C_ValutaOr) Then Exit Sub
            TassoCambio.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Delete clears the stored site id as well as the text, so later queries no longer filter on
    ''' it.
    ''' </summary>
    Private Sub DCSede_KeyUp(sender As Object, e As KeyEventArgs) Handles DCSede.KeyUp
        If e.KeyValue = Keys.Delete Then
            C_Sede = 0
            DCSede.Text = ""
        Else

        End If
    End Sub
    ''' <summary>
    ''' Delete clears the origin currency id and its text.
    ''' </summary>
    Private Sub DCOr_KeyUp(sender As Object, e As KeyEventArgs) Handles DCOr.KeyUp
        If e.KeyValue = Keys.Delete Then
            C_ValutaOr = 0
            DCOr.Text = ""
        Else

        End If
    End Sub
    ''' <summary>
    ''' Delete clears the destination currency id and its text.
    ''' </summary>
    Private Sub DcDest_KeyUp(sender As Object, e As KeyEventArgs) Handles DcDest.KeyUp
        If e.KeyValue = Keys.Delete Then
            C_ValutaDest = 0
            DcDest.Text = ""
        Else

        End If
    End Sub
    ''' <summary>
    ''' Delete clears the project id and its text, which makes the later steps stop at their project
    ''' check.
    ''' </summary>
    Private Sub DcProgettoL_KeyUp(sender As Object, e As KeyEventArgs) Handles DcProgettoL.KeyUp
        If e.KeyValue = Keys.Delete Then
            C_Progetto = 0
            DcProgettoL.Text = ""
        Else

        End If
    End Sub

    ''' <summary>
    ''' Shows the names of the stored currencies again, then rebuilds the work table with the
    ''' current choices.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If IsNt(C_Progetto) Then Exit Sub
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)

        CaricaChiusureNEW()

    End Sub

    ''' <summary>
    ''' Stores the chosen destination currency id and shows its name.
    ''' </summary>
    Private Sub DcDest_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcDest.SelectionChangeCommitted
        If DcDest.SelectedValue Is Nothing Then Exit Sub

        On Error GoTo L0
L0:
        C_ValutaDest = DcDest.SelectedValue
        DcDest.Text = DcDest.GetItemText(DcDest.SelectedItem)

        If IsNt(C_ValutaOr) Then Exit Sub
    End Sub

    ''' <summary>
    ''' Stores the chosen origin currency id and shows its name.
    ''' </summary>
    Private Sub DCOr_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCOr.SelectionChangeCommitted
        If DCOr.SelectedValue Is Nothing Then Exit Sub

        On Error GoTo L0
L0:
        C_ValutaOr = DCOr.SelectedValue
        DCOr.Text = DCOr.GetItemText(DCOr.SelectedItem)

        If IsNt(C_ValutaOr) Then Exit Sub
    End Sub

    ''' <summary>
    ''' Needs a project and both currencies; the rate date is the closing date in Data.
    ''' </summary>
    Private Sub TassoCambio_Enter(sender As Object, e As EventArgs) Handles TassoCambio.Enter
        Dim DataCambio As Date

        If IsNt(C_Progetto) Then Exit Sub

        If IsNt(C_ValutaOr) Then Exit Sub
        If IsNt(C_ValutaDest) Then Exit Sub

        C_ValutaReport = F_ValutaReport(C_Progetto)
        DataCambio = CDate(Data.Text)
        ' A rate is suggested only while the box is empty, as destination rate over origin rate to
        ' six decimals; a missing rate counts as 1. Example: origin 0.8 and destination 1.2 give
        ' 1.500000. Monthly rates are used when the report currency is 1001 or V_vellalor is off;
        ' otherwise TassoUn is used with the closing date.
        If IsNt(TassoCambio.Text) Then
            If C_ValutaReport = 1001 Or Not V_vellalor Then
                C_tassoOr = 0
                C_tassoOr = F_TassoInforEuroP(DCOr.Text, Month(DataCambio), Year(DataCambio))
                C_tassoDes = F_TassoInforEuroP(DcDest.Text, Month(DataCambio), Year(DataCambio))
                If IsNt(C_tassoOr) Then C_tassoOr = 1
                If IsNt(C_tassoDes) Then C_tassoDes = 1
                TassoCambio.Text = FormatNumber(C_tassoDes / C_tassoOr, 6)
            Else
                C_tassoOr = 0
                C_tassoOr = TassoUn(DCOr.Text, DataCambio)
                C_tassoDes = TassoUn(DcDest.Text, DataCambio)
                If IsNt(C_tassoOr) Then C_tassoOr = 1
                If IsNt(C_tassoDes) Then C_tassoDes = 1

                TassoCambio.Text = FormatNumber(C_tassoDes / C_tassoOr, 6)
            End If

            TassoCambio.Text = FormatNumber(C_tassoDes / C_tassoOr, 6)
        End If

        With TassoCambio
            TassoCambio.Select(0, Len(TassoCambio.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter normalises the rate to six decimals, or to 0.000000 when the text is not numeric,
    ''' which makes the converted balances 0; focus then goes to the load button.
    ''' </summary>
    Private Sub TassoCambio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TassoCambio.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            If IsNumeric(TassoCambio.Text) Then
                Dim Valorenumerico As String = TassoCambio.Text
                TassoCambio.Text = FormatNumber(Valorenumerico, 6)
            Else
                TassoCambio.Text = FormatNumber(0, 6)
            End If
            Button1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Exports the whole grid to Excel through the clipboard: it pastes at A1, resizes rows and
    ''' columns, removes column A shifting the rest left, and saves the workbook under the fixed
    ''' name set below.
    ''' </summary>
    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        Dim NomefileE As String

        If DataGrid1 Is Nothing Then Exit Sub
        NomefileE = NomeFolderTemp & "\ExpForm.xlsx"

        GetExcel(NomefileE)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        ' Everything is selected so GetClipboardContent copies all listed rows.
        DataGrid1.SelectAll()

        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)


        NomefileE = "GiroContiChiusureValuta"

        SalvaXls(NomefileE)

    End Sub

    ''' <summary>
    ''' F10 without Shift repeats the rate suggestion of TassoCambio_Enter; like it, it fills the
    ''' box only while it is empty, so the text must be cleared first.
    ''' </summary>
    Private Sub TassoCambio_KeyUp(sender As Object, e As KeyEventArgs) Handles TassoCambio.KeyUp
        If e.KeyCode = Keys.F10 And e.Shift = False Then
            Dim DataCambio As Date

            If IsNt(C_Progetto) Then Exit Sub

            If IsNt(C_ValutaOr) Then Exit Sub
            If IsNt(C_ValutaDest) Then Exit Sub

            C_ValutaReport = F_ValutaReport(C_Progetto)
            DataCambio = CDate(Data.Text)
            If IsNt(TassoCambio.Text) Then
                If C_ValutaReport = 1001 Or Not V_vellalor Then
                    C_tassoOr = 0

                    C_tassoOr = F_TassoInforEuroP(DCOr.Text, Month(DataCambio), Year(DataCambio))
                    C_tassoDes = F_TassoInforEuroP(DcDest.Text, Month(DataCambio), Year(DataCambio))
                    If IsNt(C_tassoOr) Then C_tassoOr = 1
                    If IsNt(C_tassoDes) Then C_tassoDes = 1

                    TassoCambio.Text = FormatNumber(C_tassoDes / C_tassoOr, 6)
                Else
                    C_tassoOr = 0
                    C_tassoOr = TassoUn(DCOr.Text, DataCambio)
                    C_tassoDes = TassoUn(DcDest.Text, DataCambio)
                    If IsNt(C_tassoOr) Then C_tassoOr = 1
                    If IsNt(C_tassoDes) Then C_tassoDes = 1

                    TassoCambio.Text = FormatNumber(C_tassoDes / C_tassoOr, 6)
                End If
                TassoCambio.Text = FormatNumber(C_tassoDes / C_tassoOr, 6)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets label texts for EN, ES, PO and FR, with Italian for any other code; it also sets the
    ''' default Descrizione text, which Command10 passes to the closing routines unless the user
    ''' changes it.
    ''' </summary>
    Private Sub TraduciFormChiusuraPAtrimonialiACurr()

        On Error Resume Next
        Select Case Id_LinguaClient

            Case Is = "EN"

                Descrizione.Text = "Closing to HQ and grouping Currency"

                Label1.Text = "Record Date"
                Label10.Text = "Project"

                Label11.Text = "Use P and L C/Account"
                Label13.Text = "From Currency"
                Label14.Text = "To Currency"
                Label15.Text = "Exch.Rate"
                Label2.Text = "Description"
                Label21.Text = "Closing Currency Financial Acc. Group on Pr.'s Branch"

                Label3.Text = "Total Credit"
                Label4.Text = "Total debit"
                Label5.Text = "Difference"
                Label6.Text = "Diversions"
                Label7.Text = "Date"
                Label8.Text = "Branch"


                Label9.Text = "Last Rcd. Number"


            Case Is = "ES"

                Descrizione.Text = "Fechando a sede e agrupando a moeda"

                Label1.Text = "Fecha de Registro"

                Label10.Text = "Proyecto"

                Label11.Text = "Utilice C/transitoria Económico"
                Label13.Text = "De moneda"

                Label14.Text = "Para moeda"

                Label15.Text = "Tasa cambio"
                Label2.Text = "Descripción"

                Label21.Text = "Conta financeira de moeda de fechamento. Grupo na  Filial do Pr."


                Label3.Text = "Haber totales"
                Label4.Text = "Total débito"
                Label5.Text = "Diferencia"
                Label6.Text = "Desvios"
                Label7.Text = "Fecha"
                Label8.Text = "Rama"


                Label9.Text = "Último Número de inscripción. Inserted"


            Case Is = "PO"

                Descrizione.Text = "Cierre a sede y agrupación Moneda"

                Label1.Text = "Data de Entrada"

                Label10.Text = "Projeto"

                Label11.Text = "Use C/transitória Economic"
                Label13.Text = "Da moeda"

                Label14.Text = "A moneda"

                Label15.Text = "Taxa câmbio"
                Label2.Text = "Descrição"

                Label21.Text = "Moneda de cierre Cuenta financiera Grupo en la Rama de Pr."


                Label3.Text = "Have total"
                Label4.Text = "Total débito"
                Label5.Text = "Diferença"
                Label6.Text = "Desvíos"
                Label7.Text = "Data"
                Label8.Text = "Filial"

                Label9.Text = "Último Número Reg. Inserida"


            Case Is = "FR"

                Descrizione.Text = "Fermeture du siège et regroupement Devise"

                Label1.Text = "Date d'inscription"

                Label10.Text = "Projet"

                Label11.Text = "Utilisez C/transitoire économique"
                Label13.Text = "De la devise"

                Label14.Text = "Vers la devise"

                Label15.Text = "Taux de change"
                Label2.Text = "Description"

                Label21.Text = "Devise de clôture Compte Financier Groupe sur la Branche du Pr."


                Label3.Text = "Avoir total"
                Label4.Text = "Total débit"
                Label5.Text = "Différence"
                Label6.Text = "Détournements"
                Label7.Text = "Date"
                Label8.Text = "Branche"

                Label9.Text = "Dernière Nombre Reg. Inséré"


            Case Else

                Descrizione.Text = "Chiusura a Sede Comp e raggr. Valuta"

                Label1.Text = "Data Registrazione"

                Label10.Text = "Progetto"

                Label11.Text = "Usa C/transitorio Economico"
                Label13.Text = "Valuta Or."
                Label14.Text = "Valuta Dest."

                Label15.Text = "Tasso Cambio"
                Label2.Text = "Descrizione"

                Label21.Text = "Chiusura Valuta dei Conti Patrimoniali - Raggruppa su Sede Comp."


                Label3.Text = "Totale Avere"
                Label4.Text = "Totale Dare"
                Label5.Text = "Differenza"
                Label6.Text = "Giroconti"
                Label7.Text = "Data"
                Label8.Text = "Sede"


                Label9.Text = "Ultimo Numero Reg. inserito"


        End Select
    End Sub
End Class
