' Builds and shows two balance grids on this filter form from the ledger table partitadoppia,
' limited to accounts listed in contibadge. RidimensionaBadgeSaldi fills DataGridSaldi with one
' row per badge, and RidimensionaBiB fills DataGridSaldiBiB with one row per account and project.
' Both read their filters from form-level fields (C_Progetto, C_Sede, C_SedeAmm, C_tipo, C_Valuta,
' Id_Progetto) and from the DataInizio/DataFine boxes. Double-clicking a row saves its scroll and
' row position (PosStartS/PosDgvS, PosStartBiB/PosDgvBiB) so the next rebuild can restore them,
' then copies the row's key into shared fields and reloads the filter lists.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Friend Class MovimentiBadge_filtra
    Inherits System.Windows.Forms.Form

    Private Sub DCTipoAnagrafica_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCTipoAnagrafica.Enter
        ' Entering the type combo clears the chosen type, so C_tipo has to be picked again before
        ' RidimensionaBadgeSaldi adds it as a condition.
        C_tipo = 0
        Me.DCTipoAnagrafica.Text = ""
        With Me.DCTipoAnagrafica
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Sums deposits minus withdrawals per badge, in the movement currency and in euro, together
    ''' with the contact's name and type. It rebuilds the bound table and grid on every call, then
    ''' reapplies the column layout and the saved position.
    ''' </summary>
    Private Sub RidimensionaBadgeSaldi()

        On Error GoTo Errore

        ' The fixed WHERE clause excludes movements with no badge, so every later filter can
        ' simply be appended with "and".
        sql = "SELECT "
        sql = sql & vbCrLf & "  P.badge, "
        sql = sql & vbCrLf & "  contatti.NomeSocietà, "
        sql = sql & vbCrLf & "  SUM(P.ImportoDepositi - P.ImportoPrelievi) As [Saldo in Valuta], "
        sql = sql & vbCrLf & "  SUM(P.EuroDepositi - P.EuroPrelievi) As [Saldo in Euro], "
        sql = sql & vbCrLf & "  contatti.IdTipoAnagrafica, "
        sql = sql & vbCrLf & "  tipoanagrafica.TipoAnagrafe "
        sql = sql & vbCrLf & "  FROM partitadoppia as P "
        sql = sql & vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = p.IdConto "
        sql = sql & vbCrLf & "  INNER JOIN contatti "
        sql = sql & vbCrLf & "  ON  P.badge = contatti.badge "
        sql = sql & vbCrLf & "  INNER JOIN tipoanagrafica "
        sql = sql & vbCrLf & "  ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica "
        sql = sql & vbCrLf & "  where not P.badge is null"

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  and  IDprogettorendiconto =  " & C_Progetto
        End If
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  ( idsedecompetenza = " & C_Sede
            sql = sql & vbCrLf & " ) "
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  (  "
            sql = sql & vbCrLf & "  P.idsedeamm = " & C_SedeAmm
            sql = sql & vbCrLf & " ) "
        End If

        ' Check2 chooses datatransazione or DataReport as the date column. With both dates the
        ' range includes both ends (between). With only an end date it uses "<" MinoreStringaData,
        ' and with only a start date it uses ">" MaggioreStringaData.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            If Check2.CheckState = CheckState.Checked = True Then
                sql = sql & vbCrLf & "  and datatransazione between "
            Else
                sql = sql & vbCrLf & "  and DataReport between "
            End If
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & "  and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            If IsNt(DataFine.Text) = False Then
                sql = sql & vbCrLf & "  and "
                If Check2.CheckState = CheckState.Checked = True Then
                    sql = sql & vbCrLf & "  datatransazione  "
                Else
                    sql = sql & vbCrLf & "  DataReport  "
                End If
                sql = sql & vbCrLf & " < " & MinoreStringaData(CDate(DataFine.Text))
            Else
                If IsNt(DataInizio.Text) = False Then
                    sql = sql & vbCrLf & "  and "
                    If Check2.CheckState = CheckState.Checked = True Then
                        sql = sql & vbCrLf & "  datatransazione  "
                    Else
                        sql = sql & vbCrLf & "  DataReport  "
                    End If
                    sql = sql & vbCrLf & "   > " & MaggioreStringaData(CDate(DataInizio.Text))
                End If
            End If
        End If

        If IsNt(C_tipo) = False Then
            sql = sql & vbCrLf & "   And contatti.IdTipoAnagrafica = " & C_tipo
        End If

        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & "   And  P.idValuta = " & C_Valuta
        End If

        sql = sql & vbCrLf & "  GROUP BY "
        sql = sql & vbCrLf & "  P.badge, "
        sql = sql & vbCrLf & "  contatti.NomeSocietà, "
        sql = sql & vbCrLf & "  contatti.IdTipoAnagrafica, "
        sql = sql & vbCrLf & "  tipoanagrafica.TipoAnagrafe "

        ' With Check9 ticked, badges whose euro balance nets to zero are dropped. For example, 100
        ' deposited and 100 withdrawn in euro gives 0, so that badge does not appear, even if its
        ' currency balance is not zero.
        If Check9.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & "  having SUM(P.EuroDepositi - P.EuroPrelievi)  <0 or SUM(P.EuroDepositi - P.EuroPrelievi)> 0 "

        End If

        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  P.badge, "
        sql = sql & vbCrLf & "  contatti.NomeSocietà,"
        sql = sql & vbCrLf & "  tipoanagrafica.TipoAnagrafe "

        ' Apri_Cs prepares cs before CreateCommand is called, and Cs_close releases it only after
        ' the reader has been loaded into ElencoS.
        Call Apri_Cs()
        ElencoS = New DataTable
        CommandS = cs.CreateCommand
        CommandS.CommandText = sql
        ' Keeps the exact query text in StringaExportDataGridS alongside the grid.
        StringaExportDataGridS = CommandS.CommandText
        ElencoS.Clear()
        ElencoS.Load(CommandS.ExecuteReader)
        CommandS.Dispose()
        DataGridSaldi.InitializeLifetimeService()

        Dim dataBS = New BindingSource(ElencoS, Nothing)
        DataGridSaldi.ReadOnly = False
        DataGridSaldi.DataSource = dataBS
        ' Each column header gets an auto-filter cell, and every column gets the same small font
        ' before sizing, so AutoResizeColumns measures with that font.
        If DataGridSaldi.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGridSaldi.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)

                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGridSaldi.AutoResizeColumns()
        DataGridSaldi.AutoResizeRows()

        Call Cs_close(cs, CommandS)
        DataGridSaldi.Refresh()
        DataGridSaldi.ReadOnly = True
        ' From here, layout errors such as a missing column index are skipped rather than
        ' reported.
        On Error Resume Next
        For i = 0 To DataGridSaldi.Columns.Count - 1
            DataGridSaldi.Columns(i).ReadOnly = True
        Next

        ' Column indices follow the SELECT order: 0 badge, 1 NomeSocietà, 2 and 3 the two
        ' balances, 4 IdTipoAnagrafica (hidden), 5 TipoAnagrafe.
        DataGridSaldi.Columns(0).Width = 90
        DataGridSaldi.Columns(1).Width = 350
        ' Only the balance headers are translated, by the client language code. Any code other
        ' than EN, ES, PO or FR gets the Italian text.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridSaldi.Columns(2).HeaderText = "Balance in Curr"
                DataGridSaldi.Columns(3).HeaderText = "Balance in €"
            Case "ES"
                DataGridSaldi.Columns(2).HeaderText = "Equilibrio M"
                DataGridSaldi.Columns(3).HeaderText = "Equilibrio €"
            Case "PO"
                DataGridSaldi.Columns(2).HeaderText = "Equilíbrio M"
                DataGridSaldi.Columns(3).HeaderText = "Equilíbrio €"
            Case "FR"
                DataGridSaldi.Columns(2).HeaderText = "Balance M"
                DataGridSaldi.Columns(3).HeaderText = "Balance €"
            Case Else
                DataGridSaldi.Columns(2).HeaderText = "Saldo in Valuta"
                DataGridSaldi.Columns(3).HeaderText = "saldo in €"
        End Select
        DataGridSaldi.Columns(4).Width = 130
        DataGridSaldi.Columns(4).Visible = False
        DataGridSaldi.Columns(5).Width = 280
        For i = 2 To 3
            DataGridSaldi.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridSaldi.Columns(i).Width = 120
            DataGridSaldi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        On Error Resume Next
        ' Restores the view saved by the double-click handler: it scrolls back to the first
        ' visible row, clears the default selection on that row and on row 0, and reselects the
        ' row that was clicked.
        If IsNt(PosDgvS) = False Then
            DataGridSaldi.FirstDisplayedScrollingRowIndex = PosStartS
            DataGridSaldi.Rows(DataGridSaldi.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridSaldi.Rows(0).Selected = False
            DataGridSaldi.Rows(PosDgvS).Selected = True
        End If

        Exit Sub
' Shows the error and continues with the statement after the one that failed, so a failed query
' can still leave the grid bound to an empty table.
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Opens the detail form for the badge on the double-clicked row, then hides this form.
    ''' </summary>
    Private Sub DataGridSaldi_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridSaldi.DoubleClick
        On Error Resume Next
        If IsNt(DataGridSaldi.Rows.Count) = True Then Exit Sub
        ' Saves the position before anything reloads, so RidimensionaBadgeSaldi can bring the user
        ' back to the same row.
        PosStartS = DataGridSaldi.FirstDisplayedScrollingRowIndex
        PosDgvS = DataGridSaldi.CurrentRow.Index
        If IsNt(DataGridSaldi.Rows(DataGridSaldi.CurrentRow.Index).Cells("Badge").Value) = False Then
            ' The badge is written to both N_Badge and P_Badge before the lists are reloaded and
            ' the next form is loaded, because those steps can read the current badge.
            N_Badge = DataGridSaldi.Rows(DataGridSaldi.CurrentRow.Index).Cells("Badge").Value
            P_Badge = N_Badge
            VisualizzaFiltri()
            CaricaContoBadge()
            CaricaBadge()
            CaricaSedi()
            CaricaValute()
            CaricaProgetti()
            ' The AppStarting cursor stays on while Movimenti_BadgeSaldiConti1 is loaded, and the
            ' default cursor is restored before the form is hidden.
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            LoadForm("Movimenti_BadgeSaldiConti1", True)


            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.Hide()

        End If
    End Sub

    Private Sub DataGridSaldi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridSaldi.KeyUp
        On Error Resume Next
        Dim KeyCode As Short = eventArgs.KeyCode
        If DataGridSaldi Is Nothing Then
            Exit Sub
        End If
        ' F12 recalculates row heights, for example after filtering or resizing with the header
        ' auto-filter.
        If KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGridSaldi.AutoResizeRows()

        End If
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With Me.DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter formats the end date in place when Formatta_data accepts it. Focus moves on to
        ' DataCombo3 whether or not the date was valid.
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) = True Then
                On Error Resume Next
            Else
                Dim VDat As String = DataFine.Text
                Dim vVero As Boolean
                Formatta_data(VDat, vVero)
                If vVero = False Then
                    On Error Resume Next
                Else
                    DataFine.Text = VDat
                    Dim VDat1 As String
                    VDat1 = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                End If
            End If
            DataCombo3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With Me.DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim valore As Boolean
        ' Enter on an empty start date refreshes the badge grid at once. Otherwise the text is
        ' normalised through the shared Val_Data field.
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) = True Then
                Call RidimensionaBadgeSaldi()
            Else

                Val_Data = DataInizio.Text
                Call Formatta_data(Val_Data, valore)
                ' Focus moves to DataFine only when Formatta_data accepts the text, so an invalid
                ' start date keeps focus here.
                If valore = True Then
                    DataInizio.Text = Val_Data
                    DataFine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sums balances per account and project for the accounts in contibadge, in the movement
    ''' currency and in euro. Only the project and transaction dates filter this query, and it
    ''' always uses datatransazione, whatever Check2 says.
    ''' </summary>
    Private Sub RidimensionaBiB()
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting


        ' The LEFT OUTER JOIN keeps movements without a project, which show an empty Progetto and
        ' group together per account.
        sql = " SELECT   " &
                vbCrLf & " partitadoppia.IDConto, " &
                vbCrLf & " conti.NomeConto, " &
                vbCrLf & " conti.ContoReport," &
                vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta], " &
                vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) As [Saldo in Euro], " &
                vbCrLf & " partitadoppia.IdProgettorendiconto, " &
                vbCrLf & " Progetti.TitoloBreve as Progetto, " &
                vbCrLf & " conti.IdChiave" &
                vbCrLf & " FROM partitadoppia " &
                vbCrLf & "  INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto " &
                vbCrLf & "  INNER JOIN contibadge ON contibadge.IDConto = conti.IdConto " &
                vbCrLf & "  LEFT OUTER JOIN progetti ON partitadoppia.IdProgettorendiconto = progetti.ID"
        ' Only the project filter can open the WHERE clause here, so each date branch checks
        ' whether "where" is already in the text to choose between "where" and "and".
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogettorendiconto = " & Id_Progetto
        End If

        ' The three date branches are mutually exclusive. A start date alone gives ">", and both
        ' dates give an inclusive between.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = True Then
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If

            sql = sql & vbCrLf & " datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))

        End If
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " datatransazione between " & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        End If
        If IsNt(DataInizio.Text) = True And IsNt(DataFine.Text) = False Then
            If InStr(1, LCase(sql), "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' With only an end date, the range starts on 1 January of that date's year. If the end
            ' date is in a later year than F_DataBilancio(), the range starts from
            ' MinoreStringaData(F_DataBilancio()) instead, so the range can cover more than one
            ' year.
            If Year(CDate(DataFine.Text)) > Year(F_DataBilancio()) Then
                sql = sql & vbCrLf & " (datatransazione between "
                sql = sql & MinoreStringaData(F_DataBilancio())
                sql = sql & vbCrLf & " and"
                sql = sql & StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & " )"

            Else
                sql = sql & vbCrLf & " (datatransazione between "
                sql = sql & StringaData(DateSerial(Year(CDate(DataFine.Text)), 1, 1))
                sql = sql & vbCrLf & " and"
                sql = sql & StringaData(CDate(DataFine.Text))
                sql = sql & vbCrLf & " )"
            End If
        End If


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " conti.ContoReport, "
        sql = sql & vbCrLf & " Progetti.TitoloBreve, "
        sql = sql & vbCrLf & " conti.IdChiave, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " Progetti.TitoloBreve"


        ' The error mode switches from Resume Next to the Errore handler for the query and load,
        ' so a database failure is shown to the user.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        On Error GoTo Errore
        Call Apri_Cs()



        ElencoBiB = New DataTable
        CommandBiB = cs.CreateCommand
        CommandBiB.CommandText = sql
        StringaExportDataGridBiB = CommandBiB.CommandText
        ElencoBiB.Clear()
        ElencoBiB.Load(CommandBiB.ExecuteReader)
        CommandBiB.Dispose()
        DataGridSaldiBiB.InitializeLifetimeService()

        Dim dataBS = New BindingSource(ElencoBiB, Nothing)
        DataGridSaldiBiB.ReadOnly = False
        DataGridSaldiBiB.DataSource = dataBS
        If DataGridSaldiBiB.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGridSaldiBiB.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)

                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGridSaldiBiB.AutoResizeColumns()
        DataGridSaldiBiB.AutoResizeRows()

        Call Cs_close(cs, CommandBiB)
        DataGridSaldiBiB.Refresh()
        DataGridSaldiBiB.ReadOnly = True
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        For i = 0 To DataGridSaldiBiB.Columns.Count - 1
            DataGridSaldiBiB.Columns(i).ReadOnly = True
        Next

        ' Column indices follow the SELECT order: 0 IDConto, 5 IdProgettorendiconto and 7 IdChiave
        ' are hidden keys, 3 and 4 are the balances, and 6 is the project title.
        DataGridSaldiBiB.Columns(0).Visible = False
        DataGridSaldiBiB.Columns(1).Width = 250
        DataGridSaldiBiB.Columns(3).HeaderText = "Saldo in Valuta"
        DataGridSaldiBiB.Columns(4).HeaderText = "saldo in €"
        DataGridSaldiBiB.Columns(5).Visible = False
        DataGridSaldiBiB.Columns(6).Width = 250
        DataGridSaldiBiB.Columns(7).Visible = False
        For i = 3 To 4
            DataGridSaldiBiB.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridSaldiBiB.Columns(i).Width = 120
            DataGridSaldiBiB.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        Me.Cursor = System.Windows.Forms.Cursors.Default

        On Error Resume Next
        On Error Resume Next
        ' Restores the scroll position and selected row saved by DataGridSaldiBiB_DoubleClick.
        If IsNt(PosDgvBiB) = False Then
            DataGridSaldiBiB.FirstDisplayedScrollingRowIndex = PosStartBiB
            DataGridSaldiBiB.Rows(DataGridSaldiBiB.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridSaldiBiB.Rows(0).Selected = False
            DataGridSaldiBiB.Rows(PosDgvBiB).Selected = True
        End If


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next


    End Sub

    ''' <summary>
    ''' Takes the account and project of the double-clicked row as the current filter and reloads
    ''' the filter lists. Unlike the badge grid, this handler stays on this form.
    ''' </summary>
    Private Sub DataGridSaldiBiB_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridSaldiBiB.DoubleClick
        On Error Resume Next
        If IsNt(DataGridSaldiBiB.Rows.Count) = True Then Exit Sub
        PosStartBiB = DataGridSaldiBiB.FirstDisplayedScrollingRowIndex
        PosDgvBiB = DataGridSaldiBiB.CurrentRow.Index
        If IsNt(DataGridSaldiBiB.Rows(DataGridSaldiBiB.CurrentRow.Index).Cells("IDConto").Value) = False Then
            ' Each key is copied only when its cell has a value, so a row without a project leaves
            ' the previous C_Progetto in place. RidimensionaBadgeSaldi then filters on that
            ' C_Progetto.
            C_Conto = DataGridSaldiBiB.Rows(DataGridSaldiBiB.CurrentRow.Index).Cells("IDConto").Value
        End If
        If IsNt(DataGridSaldiBiB.Rows(DataGridSaldiBiB.CurrentRow.Index).Cells("IdProgettorendiconto").Value) = False Then
            C_Progetto = DataGridSaldiBiB.Rows(DataGridSaldiBiB.CurrentRow.Index).Cells("IdProgettorendiconto").Value
        End If
        CaricaContoBadge()
        CaricaBadge()
        CaricaSedi()
        CaricaValute()
        CaricaProgetti()
        VisualizzaFiltri()
    End Sub

    Private Sub DataGridSaldiBiB_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridSaldiBiB.KeyUp
        On Error Resume Next
        Dim KeyCode As Short = eventArgs.KeyCode

        If DataGridSaldiBiB Is Nothing Then
            Exit Sub
        End If
        ' F12 recalculates the row heights of the account grid.
        If KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGridSaldiBiB.AutoResizeRows()

        End If
    End Sub

End Class
