' Shows the rows of the table named by NomeTabellaC_Trasf, joined to progetti, in a checkable grid
' and applies the checked rows as fund transfers. Choosing a site, a project or an end date calls
' CaricaChiusureNew and then RidimensionaC_Trasf. RidimensionaC_Trasf reloads the grid from that
' table, restores the scroll position and selection saved in PosStart1 and PosDgv1, and writes the
' sent, received and balance totals. Checking or unchecking a row writes the spunta column
' straight to the table and then reloads. The run button walks the grid and calls
' Aggiorna_Lgg_Trasf and Aggiorna_Lgg_Ricevuti for each qualifying row, with state passed through
' shared globals such as sql, C_Sede and C_Progetto.
Option Strict Off
Option Explicit On
Imports ADODB
imports System.Data.SqlClient
Partial Friend Class ChiusuraTrasfFondi
	Inherits System.Windows.Forms.Form

    Private Sub Command2C_Trasf_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command2C_Trasf.Click
        ' Asks for confirmation first; answering No jumps to EsciSubito, so nothing is changed.
        If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then GoTo EsciSubito
        ' Clears the site and project selections together with the flags. The UPDATE that follows
        ' has no WHERE clause, so it unchecks every row in the table, not only the rows the grid
        ' shows.
        C_Sede = 0
        C_Progetto = 0
        sql = "update " & NomeTabellaC_Trasf & " set spunta = 0"
        EseguiSqlComm(sql)
        On Error Resume Next
        ' The boxes are set to 0.00 before the reload, which then writes the sums it computes.
        TDareC_Trasf.Text = FormatNumber(0, 2)
        TAvereC_Trasf.Text = FormatNumber(0, 2)
        BalanceC_Trasf.Text = FormatNumber(0, 2)
        ' The reload reads the now-unflagged table back and replaces the zeroed totals with the
        ' real sums.
        RidimensionaC_Trasf()
EsciSubito:
    End Sub

    Private Sub Command4_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command4.Click
        ' Resets the shared transaction, site, row and project values before closing, so this form
        ' leaves none of them set.
        N_transizione = 0
        Sede_Passaggio = 0
        N_rigaC_Trasf = 0
        C_Progetto = 0
        Me.Close()
    End Sub

	
	Private Sub DcSedi_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcSedi.SelectionChangeCommitted
        ' Returns when there is no committed item, for example when the list is empty.
        If DcSedi.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Both dates must be filled in before a site can load the rows; the empty box gets the
        ' focus instead.
        If IsNt(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) Then
            DataTransazione.Focus()
            Exit Sub
        End If
        Me.Cursor = Cursors.Default
        ' The selected value is the site id, and C_Sede holds it as a Double for the load.
        C_Sede = CType(DcSedi.SelectedValue, Double)
        DcSedi.Text = DcSedi.GetItemText(DcSedi.SelectedItem)
        CaricaChiusureNew()
        RidimensionaC_Trasf()
    End Sub


	
	
	Private Sub DcSedi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedi.Enter
        ' Entering the box clears the site and refills its text through CaricaValore for id 0.
        ' Selecting all of the text lets typing replace it.
        C_Sede = 0
        DcSedi.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DcSedi.Select(0, Len(DcSedi.Text)) : Exit Sub
    End Sub
	
	Private Sub DcSedi_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedi.KeyPress
        ' Keys.Return and Keys.Tab have the values 13 and 9, which match the carriage-return and
        ' tab characters, so comparing them with Asc works. Any other key is left to the combo
        ' box.
        If Asc(e.KeyChar) <> System.Windows.Forms.Keys.Return And Asc(e.KeyChar) <> System.Windows.Forms.Keys.Tab Then Exit Sub
        e.Handled = True
        If IsNt(C_Sede) Then
            DcSedi.Focus() : Exit Sub
        End If
        If IsNt(DataFine.Text) Then
            DataFine.Focus() : Exit Sub
        End If
        If Not IsNt(DataTransazione.Text) Then
            Val_Data = CStr(DataTransazione.Text)
            ' Formatta_data works on Val_Data and valida in place: the normalised date is read
            ' back from Val_Data, and valida tells whether it was accepted.
            Formatta_data(Val_Data, valida)
            ' A rejected date stays selected in the box so the user can retype it.
            If valida = False Then
                With DataTransazione
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                    .Focus()
                End With
                Exit Sub
            Else
                DataTransazione.Text = Val_Data
                If IsNt(C_Sede) Then Exit Sub
                'Questi controlli sulla data devono essere fatti quando si cancella un progetto e quando lo si trasferisce
                If Not ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 10000001, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate) : DataTransazione.Focus() : Exit Sub
                End If
            End If
            ' With a valid date, the focus moves on to the run button.
            Command7C_Trasf.Focus()
        End If
    End Sub
	
	Private Sub DcSedi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedi.KeyUp
        ' Shift is a Boolean, so comparing it with 0 means Delete without Shift. This clears the
        ' site filter and reloads at once.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Sede = 0
            CaricaChiusureNew()
            RidimensionaC_Trasf()
        End If
    End Sub

	
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        If DcProgettoL.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected value is the project id, kept in C_Progetto for CaricaChiusureNew.
        C_Progetto = CType(DcProgettoL.SelectedValue, Double)
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        Me.Cursor = Cursors.Default
        CaricaChiusureNew()
        RidimensionaC_Trasf()
    End Sub
	
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        ' Makes sure C_Progetto holds 0 rather than an unset value before it is used as a lookup
        ' key.
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcProgettoL.Select(0, Len(DcProgettoL.Text))
    End Sub

	
	''' <summary>
	''' On entry, an empty box gets December 31 of the year of F_DataEsercizio, and all of its text
	''' is selected.
	''' </summary>
	Private Sub DataTransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
        If IsNt(DataTransazione) Then
            DataTransazione.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
        End If
        With DataTransazione
            .Select(0, Len(.Text))
        End With
    End Sub
	
	Private Sub DataTransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter triggers validation. Other keys are typed into the box as usual.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(DataTransazione.Text) = False Then
                Val_Data = CStr(DataTransazione.Text)
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataTransazione
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                        .Focus()
                    End With
                    Exit Sub
                Else
                    DataTransazione.Text = Val_Data
                    ' Unlike the site box, this check uses the current project and 0 as its last
                    ' two arguments.
                    If Not ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), C_Progetto, 0) Then
                        MsgBox(S_WrongDate) : DataTransazione.Focus() : Exit Sub
                    End If
                End If
                ' A valid date moves the focus on to the description, the last field the run
                ' button requires.
                DescrizioneC_Trasf.Focus()
            End If
        End If
    End Sub
	
	
	
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        ' Enter reloads the rows using whatever project and site are set at that moment.
        If Asc(e.KeyChar) <> System.Windows.Forms.Keys.Return Then Exit Sub
        e.Handled = True
        CaricaChiusureNew()
        RidimensionaC_Trasf()
    End Sub
	
	Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        ' Delete only clears the project id. The rows reload on the next Enter or selection
        ' commit.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then C_Progetto = 0
    End Sub

	
	
	''' <summary>
	''' Fills an empty end date with December 31 of the fiscal year, then selects the text for
	''' overwriting.
	''' </summary>
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        If IsNt(DataFine.Text) Then DataFine.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
	
	Private Sub DataFine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(DataFine.Text) = False Then
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataFine
                        .SelectionStart = 0
                        .SelectionLength = Len(.Text)
                        .Focus()
                    End With
                    Exit Sub
                Else
                    DataFine.Text = Val_Data
                End If
                ' A confirmed end date resets the transaction date to the fiscal year end and
                ' reloads the rows, so both dates match the new period.
                DataTransazione.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
                CaricaChiusureNew()
                RidimensionaC_Trasf()
                DataTransazione.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the table and recomputes the totals. The other handlers call it after
    ''' every change to the table so that grid and table stay in step.
    ''' </summary>
    Private Sub RidimensionaC_Trasf()

        sql = "select "
        ' The column order here sets the positions that the formatting below relies on: 0 ID, 1
        ' titolobreve, 2 Spunta, 3 Inviato, 4 Ricevuto, 5 IdProgetto.
        sql = sql & NomeTabellaC_Trasf & ".ID ,"
        sql = sql & vbCrLf & "  titolobreve ,"
        sql = sql & vbCrLf & "  Spunta ,"
        sql = sql & vbCrLf & "  Inviato  ,"
        sql = sql & vbCrLf & "  Ricevuto  ,"
        sql = sql & NomeTabellaC_Trasf
        sql = sql & vbCrLf & ".IdProgetto  "
        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabellaC_Trasf
        sql = sql & vbCrLf & "  inner join progetti on "
        sql = sql & NomeTabellaC_Trasf & ".IdProgetto = progetti.id"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  Titolobreve "

        Apri_Cs()

        Dim tb1 As New DataTable
        Dim bs1 As BindingSource

        Command01 = cs.CreateCommand()
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        tb1.Clear()
        ' The reader's rows are loaded into a fresh DataTable before the command is disposed.
        tb1.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGridC_Trasf.InitializeLifetimeService()
        bs1 = New BindingSource(tb1, Nothing)
        DataGridC_Trasf.ReadOnly = False
        DataGridC_Trasf.DataSource = bs1
        If DataGridC_Trasf.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridC_Trasf.Columns
                ' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell, which gives
                ' the column a filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If
        DataGridC_Trasf.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        ' The grid is locked for editing. Flags change only through the click and key handlers,
        ' which write to the table and reload.
        DataGridC_Trasf.ReadOnly = True
        On Error Resume Next

        On Error Resume Next
        ' On Error Resume Next skips any statement that fails, for example a column index that is
        ' missing.
        For i = 0 To DataGridC_Trasf.Columns.Count - 1
            DataGridC_Trasf.Columns(i).ReadOnly = True
        Next i

        ' The id and project id stay in the grid, hidden, because the handlers read the id cell by
        ' name.
        DataGridC_Trasf.Columns(0).Visible = False
        DataGridC_Trasf.Columns(1).Width = 270
        DataGridC_Trasf.Columns(2).Width = 70
        DataGridC_Trasf.Columns(5).Visible = False
        For i = 3 To 4
            DataGridC_Trasf.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridC_Trasf.Columns(i).Width = 120
            DataGridC_Trasf.Columns(i).defaultcellstyle.alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' The totals are zeroed first, so they read 0.00 if the sum query returns no row.
        TDareC_Trasf.Text = FormatNumber(0, 2)
        TAvereC_Trasf.Text = FormatNumber(0, 2)
        BalanceC_Trasf.Text = FormatNumber(0, 2)
        On Error Resume Next
        DataGridC_Trasf.Rows(0).Selected = False
        ' Puts back the scroll position and selected row that the handlers saved before the
        ' reload. An index past the new row count raises an error that is skipped.
        If Not IsNt(PosDgv1) Then
            DataGridC_Trasf.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridC_Trasf.Rows(DataGridC_Trasf.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridC_Trasf.Rows(0).Selected = False
            DataGridC_Trasf.Rows(PosDgv1).Selected = True
        End If

        With rrcd3
            ' The sums cover the whole table, not only the rows left visible by a column filter.
            .Open("select sum(Inviato) as dare, sum(Ricevuto) as avere from " & NomeTabellaC_Trasf, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("dare").Value) Then
                    TDareC_Trasf.Text = FormatNumber(.Fields("dare").Value, 2)
                End If
                If Not IsNt(.Fields("avere").Value) Then
                    TAvereC_Trasf.Text = FormatNumber(.Fields("avere").Value, 2)
                End If
                ' The balance is read back from the two boxes, so a null sum counts as 0. For
                ' example, a sent total of 1,500.00 with a null received total gives 1,500.00.
                BalanceC_Trasf.Text = FormatNumber((CDbl(TDareC_Trasf.Text) + 0) - (CDbl(TAvereC_Trasf.Text) + 0), 2)
            End If
            .Close()
        End With
    End Sub

	Private Sub Command7C_Trasf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7C_Trasf.Click
        ' Both dates must be present and parse as dates, and the description must be filled,
        ' before anything runs.
        If IsNt(DataFine.Text) Then
            MsgBox(S_WrongData) : Exit Sub
        End If
        If IsNt(DataTransazione.Text) Then
            MsgBox(S_WrongData) : Exit Sub
        End If
        If Not IsDate(DataTransazione.Text) Then MsgBox(S_WrongData) : Exit Sub
        If Not IsDate(DataFine.Text) Then MsgBox(S_WrongData) : Exit Sub
        If IsNt(DescrizioneC_Trasf.Text) Then
            DescrizioneC_Trasf.Focus()
            Exit Sub
        End If
        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then GoTo EsciSubito
        On Error Resume Next

        ' Reloads first so that the loop sees the flags currently stored in the table.
        RidimensionaC_Trasf()

        C_rig = 0
        ' The loop stops when C_rig reaches the row count, so an empty grid runs nothing.
        While C_rig <> DataGridC_Trasf.Rows.Count()
            DataGridC_Trasf.Rows(C_rig).Selected = True
            'Se inserite delle righe vuote vado avanti senza far nulla
            If (DataGridC_Trasf.Rows(C_rig).Cells("Spunta").Value And IsNt(DataGridC_Trasf.Rows(C_rig).Cells("inviato").Value) = False And IsNt(DataGridC_Trasf.Rows(C_rig).Cells("Ricevuto").Value) = False) Then
                ' Each qualifying row is processed by these two calls. rrcd1 and rrcd2 are then
                ' closed and the three Euro counters zeroed, so the next row starts from zero.
                Aggiorna_Lgg_Trasf() : Aggiorna_Lgg_Ricevuti()
                rrcd1.Close()
                rrcd2.Close()
                EuroInviatiC_Trasf = 0
                EuroGiratiC_Trasf = 0
                EuroRicevutiC_Trasf = 0
            End If
            ' Scrolls each row into view as it is processed.
            DataGridC_Trasf.FirstDisplayedScrollingRowIndex = C_rig
            DataGridC_Trasf.Rows(C_rig).Selected = True
            C_rig = C_rig + 1
        End While

        On Error Resume Next
        ' Sets the table name to ChiusuraTrasf followed by NomePc before the final reload.
        NomeTabellaC_Trasf = "ChiusuraTrasf" & NomePc
        Close_rrcd()

        CaricaChiusureNew()
        On Error Resume Next
        RidimensionaC_Trasf()
EsciSubito:
    End Sub

    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridC_Trasf.CellMouseClick
        On Error Resume Next
        If DataGridC_Trasf Is Nothing Then Exit Sub
        If IsNt(DataGridC_Trasf.Rows.Count) Then Exit Sub
        Dim Colname As String = DataGridC_Trasf.Columns(e.ColumnIndex).Name
        Select Case LCase(Colname)
            Case "spunta"
                ' A click on the header has a RowIndex of -1 and does not change any flag.
                If e.RowIndex < 0 Then Exit Sub
                Dim flag As Integer = ControllaCheckCell(DataGridC_Trasf, e.ColumnIndex)
                ' Saves the scroll position and the current row, so that RidimensionaC_Trasf can
                ' restore them after the reload.
                PosStart1 = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGridC_Trasf.CurrentRow.Index
                N_rigaC_Trasf = DataGridC_Trasf.Rows(DataGridC_Trasf.CurrentRow.Index).Cells("id").Value
                ' ControllaCheckCell supplies the new flag value, and the UPDATE writes it for
                ' that single row id.
                sql = "update " & NomeTabellaC_Trasf & " set spunta = " & flag
                sql = sql & vbCrLf & "  where id = " & N_rigaC_Trasf
                EseguiSqlComm(sql)
                On Error Resume Next
                RidimensionaC_Trasf()
        End Select
    End Sub

    Private Sub DataGrid1_KeyUp(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridC_Trasf.KeyUp
        On Error Resume Next
        If DataGridC_Trasf Is Nothing Then Exit Sub
        Dim KeyCode As Short = eventArgs.KeyCode

        ' Saves the position before any key handling, so that the reloads keep the user's place.
        PosStart1 = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridC_Trasf.CurrentRow.Index
        ' F12 resets the row template and every existing row to a height of 19.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGridC_Trasf.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridC_Trasf.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        On Error Resume Next
        If IsNt(DataGridC_Trasf.Rows.Count) Then
            Exit Sub
        End If

        ' Ctrl+C exits early and leaves the copy to the grid itself.
        If KeyCode = System.Windows.Forms.Keys.C And eventArgs.Control = True Then
            Exit Sub
        End If
        PosStart1 = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGridC_Trasf.CurrentRow.Index
        ' Ctrl+[ or F3 shows the help for the Ctrl+Z and Ctrl+X shortcuts.
        If (eventArgs.Control And KeyCode = Keys.OemOpenBrackets) Or KeyCode = Keys.F3 Then
            MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll)
        ElseIf eventArgs.Control And KeyCode = System.Windows.Forms.Keys.X Then
            ' Unlike the unflag-all button, this sends one UPDATE per grid row. Rows hidden by a
            ' column filter keep their flag.
            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            C_rig = 0
            DataGridC_Trasf.Rows(C_rig).Selected = True
            While C_rig <> DataGridC_Trasf.Rows.Count()
                DataGridC_Trasf.Rows(C_rig).Selected = True
                N_rigaC_Trasf = DataGridC_Trasf.Rows(C_rig).Cells("id").Value
                sql = "update " & NomeTabellaC_Trasf & " set spunta = 0 where id = " & N_rigaC_Trasf
                EseguiSqlComm(sql)
                DataGridC_Trasf.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            End While
            RidimensionaC_Trasf()
        ElseIf eventArgs.Control And KeyCode = System.Windows.Forms.Keys.Z Then
            ' Sets the flag to 1 for each row in the grid, one UPDATE per row, then reloads once.
            If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            C_rig = 0
            DataGridC_Trasf.Rows(C_rig).Selected = True
            While C_rig <> DataGridC_Trasf.Rows.Count()
                DataGridC_Trasf.Rows(C_rig).Selected = True
                N_rigaC_Trasf = DataGridC_Trasf.Rows(C_rig).Cells("id").Value
                sql = "update " & NomeTabellaC_Trasf & " set spunta = 1 where id = " & N_rigaC_Trasf
                EseguiSqlComm(sql)
                DataGridC_Trasf.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            End While
            RidimensionaC_Trasf()
        End If
    End Sub

    Private Sub DataGrid1_DoubleClick(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataGridC_Trasf.DoubleClick

        If IsNt(DataGridC_Trasf.Rows.Count) Then Exit Sub

        PosStart1 = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGridC_Trasf.CurrentRow.Index
        ' The double-clicked row's id is used to update just that row in the table.
        N_rigaC_Trasf = DataGridC_Trasf.Rows(PosDgv1).Cells("id").Value
        ' A row whose Spunta value IsNt reports as unset becomes 1, and any other value becomes 0,
        ' so each double-click toggles the flag.
        If IsNt(DataGridC_Trasf.Rows(PosDgv1).Cells("Spunta").Value) Then
            sql = "update " & NomeTabellaC_Trasf & " set spunta = 1 where id = " & N_rigaC_Trasf
            EseguiSqlComm(sql)
            RidimensionaC_Trasf()
        Else
            sql = "update " & NomeTabellaC_Trasf & " set spunta = 0 where id = " & N_rigaC_Trasf
            EseguiSqlComm(sql)
            RidimensionaC_Trasf()
        End If

    End Sub

    ''' <summary>
    ''' Selecting all of the text on entry lets typing replace the description.
    ''' </summary>
    Private Sub DescrizioneC_Trasf_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneC_Trasf.Enter
        With DescrizioneC_Trasf
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DescrizioneC_Trasf_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneC_Trasf.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab does not insert a character and moves the focus to Command2C_Trasf.
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            On Error Resume Next
            Command2C_Trasf.Focus()
        End If
    End Sub

End Class
