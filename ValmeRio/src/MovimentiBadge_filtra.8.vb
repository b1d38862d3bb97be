' Builds balance summaries for accounts that appear in contibadge, shows them in this form's
' grids, and lets a double-click on a grid row set the account and badge used as the current
' filter. Two query builders put together a SQL SELECT from the date boxes and the form-level
' filter values. They run it on the shared connection cs, load the rows into a DataTable and bind
' that table to a grid with auto-filter headers and fixed column formats. A row of check boxes
' acts as mutually exclusive switches, and VisualizzaGrid then shows only the grid that matches
' the checked box. Double-click handlers save scroll and row positions and the chosen account in
' shared fields such as C_Conto and P_Badge, so each selection shapes the next query.
Partial Friend Class MovimentiBadge_filtra
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Sums deposits minus withdrawals per account, once in the account currency and once in euro,
  ''' and joins contibadge so that only accounts listed there appear. The rows can be limited to
  ''' project Id_Progetto and to the range set by DataInizio and DataFine, and the result goes to
  ''' DataGridSaldiBiB1.
  ''' </summary>
  Private Sub RidimensionaBiB1()
    ' Under Resume Next, a statement that raises while the text is built, such as CDate on a box
    ' that holds no date, is skipped and building goes on.
    On Error Resume Next
    Me.Cursor = Cursors.AppStarting
    sql = " SELECT   "
    sql = sql & vbCrLf & " partitadoppia.IDConto, "
    sql = sql & vbCrLf & " conti.NomeConto, "
    sql = sql & vbCrLf & " conti.ContoReport,"
    sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta], "
    sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) As [Saldo in Euro] "
    sql = sql & vbCrLf & " FROM partitadoppia "
    sql = sql & vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
    sql = sql & vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = conti.IdConto "
    sql = sql & vbCrLf & "  LEFT OUTER JOIN progetti ON partitadoppia.IdProgettorendiconto = progetti.ID"

    ' The project condition comes first, so when it is present it opens the WHERE clause itself.
    If Not IsNt(Id_Progetto) Then
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " idprogettorendiconto = " & Id_Progetto
    End If


    ' The three date cases exclude each other: start date only, both dates, or end date only. With
    ' both boxes empty no date condition is added. Each case looks for "where" already in the text
    ' to choose between "where" and "and".
    If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      ' With only a start date, rows must fall after the value that MaggioreStringaData builds
      ' from that date.
      sql = sql & vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
    End If

    If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      ' With both dates, BETWEEN includes both formatted ends.
      sql = sql & vbCrLf & " datatransazione between " & StringaData(CDate(DataInizio.Text)) & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
    End If

    If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
      If InStr(1, LCase(sql), "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      ' With only an end date, the lower bound depends on the year. If F_DataBilancio is in year Y
      ' and the end date is in Y+1, the range starts from MinoreStringaData(F_DataBilancio()). If
      ' the end date is in Y or earlier, it starts on 1 January of the end date's year.
      If Year(CDate(DataFine.Text)) > Year(F_DataBilancio()) Then
        sql = sql & vbCrLf & " (datatransazione between " & MinoreStringaData(F_DataBilancio())
        sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
      Else
        sql = sql & vbCrLf & " (datatransazione between " & StringaData(DateSerial(Year(CDate(DataFine.Text)), 1, 1))
        sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
      End If
    End If

    ' GROUP BY lists the same three plain columns as the SELECT, so each account gives one row
    ' holding its two sums.
    sql = sql & vbCrLf & " GROUP BY "
    sql = sql & vbCrLf & " partitadoppia.IDConto, "
    sql = sql & vbCrLf & " conti.NomeConto, "
    sql = sql & vbCrLf & " conti.ContoReport"
    sql = sql & vbCrLf & " ORDER BY "
    sql = sql & vbCrLf & " conti.ContoReport,"
    sql = sql & vbCrLf & " conti.NomeConto"


    Me.Cursor = Cursors.AppStarting
    ' From here on, an error jumps to errore_tabella, which shows the message and resumes at the
    ' following statement, so grid setup continues even when the query fails.
    On Error GoTo errore_tabella
    Call Apri_Cs()
    ElencoBiB1 = New DataTable
    CommandBiB1 = cs.CreateCommand
    CommandBiB1.CommandText = sql
    ' The query text is saved in StringaExportDataGridBiB1 before it runs, so the field holds it
    ' even if execution fails.
    StringaExportDataGridBiB1 = CommandBiB1.CommandText
    ElencoBiB1.Clear()
    ' DataTable.Load reads every reader row into memory. After that the command can be disposed
    ' and the connection closed by Cs_close, while the grid keeps its data.
    ElencoBiB1.Load(CommandBiB1.ExecuteReader)
    CommandBiB1.Dispose()
    DataGridSaldiBiB1.InitializeLifetimeService()

    ' The grid is bound through a BindingSource. Each column header is wrapped in a
    ' DataGridViewAutoFilterColumnHeaderCell, and cells use a 10.2-pixel font.
    Dim bm As New BindingSource(ElencoBiB1, Nothing)
    DataGridSaldiBiB1.ReadOnly = False
    DataGridSaldiBiB1.DataSource = bm
    If Not DataGridSaldiBiB1.DataSource Is Nothing Then
      For Each column As DataGridViewColumn In DataGridSaldiBiB1.Columns
        column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
        column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
      Next
    End If
    DataGridSaldiBiB1.AutoResizeColumns()
    DataGridSaldiBiB1.AutoResizeRows()
    Call Cs_close(cs, CommandBiB1)
    DataGridSaldiBiB1.Refresh()
    DataGridSaldiBiB1.ReadOnly = True
    ' Back under Resume Next: if the query failed and the grid has fewer columns, the index
    ' lookups below are skipped instead of stopping the method.
    On Error Resume Next
    Me.Cursor = Cursors.Default

    For i = 0 To DataGridSaldiBiB1.Columns.Count - 1
      DataGridSaldiBiB1.Columns(i).ReadOnly = True
    Next

    ' Indexes follow the SELECT order: 0 IDConto (hidden), 1 NomeConto, 2 ContoReport, 3 and 4 the
    ' currency and euro sums.
    DataGridSaldiBiB1.Columns(0).Visible = False
    DataGridSaldiBiB1.Columns(1).Width = 250
    DataGridSaldiBiB1.Columns(3).HeaderText = "Saldo in Valuta"
    DataGridSaldiBiB1.Columns(4).HeaderText = "saldo in €"

    ' Columns 3 and 4 use a thousands group and two decimals with the current culture's
    ' separators, so 1234.5 shows as 1,234.50 or 1.234,50.
    For i = 3 To 4
      DataGridSaldiBiB1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
      DataGridSaldiBiB1.Columns(i).Width = 120
      DataGridSaldiBiB1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    Next
    Me.Cursor = Cursors.Default
    On Error Resume Next
    On Error Resume Next
    ' When PosDgvBiB holds a value, the grid scrolls to PosStartBiB, clears the default selection
    ' on the first shown row and on row 0, and selects row PosDgvBiB.
    If Not IsNt(PosDgvBiB) Then
      DataGridSaldiBiB1.FirstDisplayedScrollingRowIndex = PosStartBiB
      DataGridSaldiBiB1.Rows(DataGridSaldiBiB1.FirstDisplayedScrollingRowIndex).Selected = False
      DataGridSaldiBiB1.Rows(0).Selected = False
      DataGridSaldiBiB1.Rows(PosDgvBiB).Selected = True
    End If


    Exit Sub
errore_tabella:
    MsgBox(Err.Description)
    Resume Next
  End Sub
  ''' <summary>
  ''' These label click handlers are empty, so clicking these labels has no effect.
  ''' </summary>
  Private Sub Label13_Click(sender As Object, e As EventArgs) Handles Label13.Click

  End Sub
  Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

  End Sub

  Private Sub Label18_Click(sender As Object, e As EventArgs) Handles Label18.Click

  End Sub

  Private Sub Label37_Click(sender As Object, e As EventArgs) Handles Label37.Click

  End Sub

  Private Sub Label14_Click(sender As Object, e As EventArgs) Handles Label14.Click

  End Sub

  ''' <summary>
  ''' Saves the scroll and row position in PosStartS and PosDgvS and takes the account from the
  ''' IDConto cell, then reloads the badge account, badge, site and currency lists and refreshes the
  ''' filters. An empty IDConto cell leaves C_Conto as it was.
  ''' </summary>
  Private Sub DataGridSaldiBiB1_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGridSaldiBiB1.DoubleClick
    On Error Resume Next
    If IsNt(DataGridSaldiBiB1.Rows.Count) Then
      Exit Sub
    End If
    PosStartS = DataGridSaldiBiB1.FirstDisplayedScrollingRowIndex
    PosDgvS = DataGridSaldiBiB1.CurrentRow.Index
    If Not IsNt(DataGridSaldiBiB1.Rows(DataGridSaldiBiB1.CurrentRow.Index).Cells("IDConto").Value) Then
      C_Conto = DataGridSaldiBiB1.Rows(DataGridSaldiBiB1.CurrentRow.Index).Cells("IDConto").Value
    End If
    CaricaContoBadge()
    CaricaBadge()
    CaricaSedi()
    CaricaValute()
    VisualizzaFiltri()
  End Sub

  ''' <summary>
  ''' F12 resizes the rows to fit their content; any other key is ignored.
  ''' </summary>
  Private Sub DataGridSaldiBiB1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGridSaldiBiB1.KeyUp
    On Error Resume Next
    If DataGridSaldiBiB1 Is Nothing Then
      Exit Sub
    End If
    If (eventArgs.KeyCode = Keys.F12) Then
      DataGridSaldiBiB1.AutoResizeRows()
    Else
    End If
  End Sub

  ''' <summary>
  ''' Each of these five check boxes clears the other four before calling VisualizzaGrid, so at most
  ''' one stays checked. Clicking a box that was checked unchecks it, and then no grid is shown.
  ''' </summary>
  Private Sub Check3_Click(sender As Object, e As EventArgs) Handles Check3.Click
    CheckBiB.CheckState = CheckState.Unchecked
    CheckBox1.CheckState = CheckState.Unchecked
    CheckBox2.CheckState = CheckState.Unchecked
    CheckBox3.CheckState = CheckState.Unchecked

    Call VisualizzaGrid()

  End Sub

  Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
    Check3.CheckState = CheckState.Unchecked
    CheckBiB.CheckState = CheckState.Unchecked
    CheckBox2.CheckState = CheckState.Unchecked
    CheckBox3.CheckState = CheckState.Unchecked
    Call VisualizzaGrid()
  End Sub

  Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
    Check3.CheckState = CheckState.Unchecked
    CheckBiB.CheckState = CheckState.Unchecked
    CheckBox1.CheckState = CheckState.Unchecked
    CheckBox3.CheckState = CheckState.Unchecked
    Call VisualizzaGrid()
  End Sub

  Private Sub CheckBox3_Click(sender As Object, e As EventArgs) Handles CheckBox3.Click
    Check3.CheckState = CheckState.Unchecked
    CheckBiB.CheckState = CheckState.Unchecked
    CheckBox1.CheckState = CheckState.Unchecked
    CheckBox2.CheckState = CheckState.Unchecked
    Call VisualizzaGrid()
  End Sub

  Private Sub CheckBiB_Click(sender As Object, e As EventArgs) Handles CheckBiB.Click
    Check3.CheckState = CheckState.Unchecked
    CheckBox1.CheckState = CheckState.Unchecked
    CheckBox2.CheckState = CheckState.Unchecked
    CheckBox3.CheckState = CheckState.Unchecked
    Call VisualizzaGrid()
  End Sub
  ''' <summary>
  ''' Hides all five grids, then shows the one that matches the check boxes. CheckBox1 takes
  ''' priority over CheckBiB, CheckBox2 and CheckBox3, which are tested only in its Else branch,
  ''' while Check3 is tested on its own.
  ''' </summary>
  Private Sub VisualizzaGrid()
    DataGrid1.Visible = False
    DataGridSaldi.Visible = False
    DataGridSaldiBiB.Visible = False
    DataGridSaldiBiB1.Visible = False
    DataGridSaldiCB.Visible = False

    If Check3.CheckState = CheckState.Checked Then
      DataGrid1.Visible = True

    End If
    If CheckBox1.CheckState = CheckState.Checked Then
      DataGridSaldiBiB.Visible = True
    Else

      If CheckBiB.CheckState = CheckState.Checked Then
        DataGridSaldiBiB1.Visible = True
      End If
      If CheckBox2.CheckState = CheckState.Checked Then
        DataGridSaldiCB.Visible = True
      End If
      If CheckBox3.CheckState = CheckState.Checked Then

        DataGridSaldi.Visible = True
      End If
    End If
  End Sub
  ''' <summary>
  ''' Gives balances per account and badge, with the company name from contatti. The left join keeps
  ''' badges that have no contact, with an empty name. Rows are filtered by C_Conto, P_Badge,
  ''' C_Progetto, C_Sede and the dates, and the result goes to DataGridSaldiCB.
  ''' </summary>
  Private Sub RidimensionaCB()
    On Error Resume Next

    Me.Cursor = Cursors.AppStarting
    sql = " SELECT   "
    sql = sql & vbCrLf & " partitadoppia.IDConto, "
    sql = sql & vbCrLf & " conti.NomeConto, "
    sql = sql & vbCrLf & " conti.ContoReport,"
    sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta], "
    sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) As [Saldo in Euro], "
    sql = sql & vbCrLf & " Partitadoppia.badge, "
    sql = sql & vbCrLf & " contatti.nomesocietà"
    sql = sql & vbCrLf & " FROM partitadoppia "
    sql = sql & vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
    sql = sql & vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = conti.IdConto "
    sql = sql & vbCrLf & "  left JOIN contatti ON contatti.badge = partitadoppia.badge "
    ' The account condition comes first, so it opens the WHERE clause itself.
    If Not IsNt(C_Conto) Then
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " partitadoppia.IDCONTO = " & C_Conto
    End If
    If Not IsNt(P_Badge) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      ' The badge is written as a string literal with each single quote doubled, so a badge such
      ' as O'K becomes 'O''K' and stays inside the literal.
      sql = sql & vbCrLf & " (Partitadoppia.badge= '" & Replace(P_Badge, "'", "''") & "' "
      sql = sql & vbCrLf & "  )"
    End If
    If Not IsNt(C_Progetto) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      sql = sql & vbCrLf & " idprogettorendiconto= " & C_Progetto
    End If

    If Not IsNt(C_Sede) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      sql = sql & vbCrLf & " idSedeCompetenza= " & C_Sede
    End If
    If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      sql = sql & vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
    End If

    If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      sql = sql & vbCrLf & " datatransazione between " & StringaData(CDate(DataInizio.Text)) & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
    End If

    If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
      If InStr(1, sql, "where") <> 0 Then
        sql = sql & vbCrLf & " and "
      Else
        sql = sql & vbCrLf & " where "
      End If
      ' With only an end date, rows must fall before that date. Unlike RidimensionaBiB1, there is
      ' no lower bound tied to the year.
      sql = sql & vbCrLf & " datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
    End If
    ' Grouping also by badge and company name gives one row for each account and badge pair.
    sql = sql & vbCrLf & " GROUP BY "
    sql = sql & vbCrLf & " partitadoppia.IDConto, "
    sql = sql & vbCrLf & " conti.NomeConto, "
    sql = sql & vbCrLf & " conti.ContoReport, "
    sql = sql & vbCrLf & " contatti.nomesocietà, "
    sql = sql & vbCrLf & " Partitadoppia.badge "
    sql = sql & vbCrLf & " ORDER BY "
    sql = sql & vbCrLf & " conti.NomeConto, "
    sql = sql & vbCrLf & " conti.ContoReport,"
    sql = sql & vbCrLf & " contatti.nomesocietà, "
    sql = sql & vbCrLf & " Partitadoppia.badge "
    Me.Cursor = Cursors.AppStarting
    On Error GoTo errore_tabella
    Call Apri_Cs()
    ElencoCB = New DataTable
    CommandCB = cs.CreateCommand
    CommandCB.CommandText = sql
    StringaExportDataGridSaldiCB = CommandCB.CommandText
    ElencoCB.Clear()
    ElencoCB.Load(CommandCB.ExecuteReader)
    CommandCB.Dispose()

    DataGridSaldiCB.InitializeLifetimeService()

    Dim bm As New BindingSource(ElencoCB, Nothing)
    DataGridSaldiCB.ReadOnly = False
    DataGridSaldiCB.DataSource = bm
    If Not DataGridSaldiCB.DataSource Is Nothing Then
      For Each column As DataGridViewColumn In DataGridSaldiCB.Columns
        column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
        column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
      Next
    End If
    DataGridSaldiCB.AutoResizeColumns()
    DataGridSaldiCB.AutoResizeRows()
    Call Cs_close(cs, CommandCB)
    DataGridSaldiCB.Refresh()
    DataGridSaldiCB.ReadOnly = True
    On Error Resume Next
    Me.Cursor = Cursors.Default

    For i = 0 To DataGridSaldiCB.Columns.Count - 1
      DataGridSaldiCB.Columns(i).ReadOnly = True
    Next

    ' Indexes follow the SELECT order: 0 IDConto (hidden), 1 NomeConto, 2 ContoReport, 3 and 4 the
    ' sums, 5 badge, 6 company name.
    DataGridSaldiCB.Columns(0).Visible = False

    DataGridSaldiCB.Columns(1).Width = 250
    DataGridSaldiCB.Columns(2).Width = 120
    DataGridSaldiCB.Columns(3).HeaderText = "Saldo in Valuta"
    DataGridSaldiCB.Columns(4).HeaderText = "saldo in €"
    DataGridSaldiCB.Columns(5).Width = 100
    DataGridSaldiCB.Columns(6).Width = 300
    For i = 3 To 4
      DataGridSaldiCB.Columns(i).DefaultCellStyle.Format = "#,##0.00"
      DataGridSaldiCB.Columns(i).Width = 120
      DataGridSaldiCB.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    Next


    Me.Cursor = Cursors.Default
    Exit Sub
errore_tabella:
    MsgBox(Err.Description)
    Resume Next
  End Sub
  ''' <summary>
  ''' Delete without Shift resets the account filter C_Conto to 0.
  ''' </summary>
  Private Sub DataContoBadge_KeyUp(eventSender As Object, e As KeyEventArgs) Handles DataContoBadge.KeyUp

    If e.KeyCode = Keys.Delete And e.Shift = False Then
      C_Conto = 0
    End If
  End Sub

  ''' <summary>
  ''' Delete without Shift resets C_tipo to 0.
  ''' </summary>
  Private Sub DCTipoAnagrafica_KeyUp(eventSender As Object, e As KeyEventArgs) Handles DCTipoAnagrafica.KeyUp
    If e.KeyCode = Keys.Delete And e.Shift = False Then
      C_tipo = 0
    End If
  End Sub
  ''' <summary>
  ''' Saves the scroll and row position in PosStartCB and PosDgvCB, takes the row's account and
  ''' possibly its badge as filters, and refreshes the filters. It then checks whether the account
  ''' may be used here.
  ''' </summary>
  Private Sub DataGridSaldiCB_DoubleClick(sender As Object, e As EventArgs) Handles DataGridSaldiCB.DoubleClick
    If IsNt(DataGridSaldiCB.Rows.Count) Then
      Exit Sub
    End If
    On Error Resume Next
    PosStartCB = DataGridSaldiCB.FirstDisplayedScrollingRowIndex
    PosDgvCB = DataGridSaldiCB.CurrentRow.Index
    If Not IsNt(DataGridSaldiCB.Rows.Count) Then
      If Not IsNt(DataGridSaldiCB.Rows(DataGridSaldiCB.CurrentRow.Index).Cells("idconto").Value) Then
        ' When Check1 is ticked, this block leaves P_Badge as it is. Otherwise P_Badge changes only
        ' when the row carries a badge; an empty badge cell keeps the badge chosen before.
        If Check1.CheckState <> CheckState.Checked Then
          If Not IsNt(DataGridSaldiCB.Rows(DataGridSaldiCB.CurrentRow.Index).Cells("Badge").Value) Then
            P_Badge = DataGridSaldiCB.Rows(DataGridSaldiCB.CurrentRow.Index).Cells("Badge").Value
          End If
        End If
        ' C_Conto is set before VisualizzaFiltri runs, so the filters shown reflect the new
        ' account.
        C_Conto = DataGridSaldiCB.Rows(DataGridSaldiCB.CurrentRow.Index).Cells("idconto").Value

        Call VisualizzaFiltri()
        Variabile_passaggio = C_Conto

        ' The account and the result of Conto_Collegato for it are both passed to IdContoLeggi.
        ' When that returns True, S_WarnNonConsentito is shown and the handler stops.
        Variabile_passaggio1 = Conto_Collegato(Variabile_passaggio)
        If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
          MsgBox(S_WarnNonConsentito)
          Exit Sub
        End If

        ' When AB_Progetta is False the handler returns here, before the cursor is reset.
        If AB_Progetta = False Then Exit Sub
        Me.Cursor = Cursors.Default
      End If

    End If
  End Sub

End Class
