' Lists the current project's double-entry records (PartitaDoppia) whose report date falls before
' the project's start date or after its extension date, optionally narrowed to one currency, and
' lets the user act on them. Ridimensiona is the central refresh: it rebuilds the query, reloads
' and formats the grid, calls Calcola_totali for the footer totals and restores the scroll and
' selection saved in PosStart1 and PosDgv1. Handlers that change data (flagging, delete, report
' date change, currency filter) record the grid position first and call Ridimensiona last, so the
' user stays on the same row. Other actions pass the chosen transaction to other forms through
' shared variables such as N_transizione and Sede_Passaggio, then hide this form.
Imports ADODB
Imports Microsoft.Office.Interop

Partial Friend Class Movimenti_OutOfRange
#Disable Warning CA1051 ' Do not declare visible instance fields
    Dim Saldo_euro As Double
#Enable Warning CA1051 ' Do not declare visible instance fields
    Dim Ricevuto_euro As Double
    Dim Pagato_euro As Double
    Dim StringaCs As String
    Dim StringaExportDatagrid2 As String
    ''' <summary>
    ''' Receives the text of the last grid query built by Ridimensiona.
    ''' </summary>
    Dim StringaExportDatagrid1 As String
    ''' <summary>
    ''' Replaced on every refresh by a command created from the shared connection cs, then disposed
    ''' after the grid is loaded.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the grid's current row, saved before an action so Ridimensiona can select it again
    ''' after the reload.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' First visible row index, saved together with PosDgv1 and restored as the scroll position by
    ''' Ridimensiona.
    ''' </summary>
    Dim PosStart1 As Integer
    Public WithEvents Elenco As New DataTable
    Dim C_Progetto As Double
    Dim Pagato_locale As Double
    Dim Ricevuto_locale As Double
    Dim Saldo_locale As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Currency id chosen in DCValute; it is reset with Nothing, and while IsNt reports it as empty
    ''' no currency condition is added to the grid or totals queries.
    ''' </summary>
    Dim C_Valuta As Double

    ''' <summary>
    ''' Sums deposits and withdrawals, in local currency and in euro, for the same project and
    ''' currency filter as the grid, rounds each to two decimals in SQL and writes them to the four
    ''' total labels; unlike Ridimensiona it adds no report-date condition.
    ''' </summary>
    Private Sub Calcola_totali()
        'Calcola i totali delle valute Locali

        TblInput = "Select cast(sum(ImportoDepositi) AS decimal(18, 2)) as LocaleDare, "
        TblInput &= "  cast(sum(ImportoPrelievi) AS decimal(18, 2)) as LocaleAvere, "
        TblInput &= " cast(sum(EuroDepositi) AS decimal(18, 2)) as EuroDare, "
        TblInput &= " cast(sum(Europrelievi) AS decimal(18, 2)) as EuroAvere from PartitaDoppia "

        TblInput &= " where idprogettorendiconto = " & Id_Progetto
        If Not IsNt(C_Valuta) Then
            TblInput &= " and idValuta = " & C_Valuta
        End If

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Any failing step from here on is skipped, so a label whose value cannot be read or
        ' formatted keeps its previous text and Close_rrcd is still reached.
        On Error Resume Next
        rrcd0.MoveFirst()
        s_Dare_locale.Text = FormatNumber(rrcd0.Fields("LocaleDare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        S_Avere_Locale.Text = FormatNumber(rrcd0.Fields("LocaleAvere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        s_Dare_euro.Text = FormatNumber(rrcd0.Fields("eurodare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        S_Avere_Euro.Text = FormatNumber(rrcd0.Fields("euroavere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Passes the current row's id, transaction number and site to a split form; answering No opens
    ''' m_Ripartisci, Yes opens M_Partitadoppia_Ripartisci.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            Exit Sub
        End If
        Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        ' The opened form may set the shared Errore flag; this form hides only if it is still
        ' False afterwards, and the flag is cleared again for the next use.
        Errore = False
        If MsgBox(S_AskDistrRiga(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            LoadForm("m_Ripartisci", True)
        Else
            LoadForm("M_Partitadoppia_Ripartisci", True)
        End If
        If Errore = False Then Me.Hide()
        Errore = False
    End Sub

    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet of a workbook in the temp
    ''' folder, sizes rows and columns, and saves it under this form's Name.
    ''' </summary>
    Private Sub EsportaInExcel()

        Dim nomeexcel As String
        If DataGrid1 Is Nothing Then Exit Sub
        ' The same file name is reused on every export from this form.
        nomeexcel = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(nomeexcel)
        MyXl.Application.Visible = True

        FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        ' Under the default ClipboardCopyMode, selecting all rows also copies the row header cells
        ' as a leading column, which is why column A is deleted after the paste.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        ' Activating A1 makes the pasted block start at the top-left cell of the sheet.
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        Dim nome As String
        nome = Name
        SalvaXls(nome)
    End Sub


    Private Sub Command18_Click(eventSender As Object, eventArgs As EventArgs) Handles Command18.Click
        Close()
    End Sub

    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error GoTo 0
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' Deletion needs both the transaction number and the site of the current row; a row
        ' missing either is ignored.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) And Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
            ' The AB_Cancella permission is checked first, then two separate confirmations must
            ' both be answered Yes.
            If Not AB_Cancella Then MsgBox(S_NonAutorizzato()) : Exit Sub
            If MsgBox(S_SicuroCancella(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            If MsgBox(S_Delete(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Close_rrcd() : Exit Sub

            On Error GoTo 0
            ' Both keys are converted to Double before being passed to CancellaPn.
            CancellaPn(CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value), CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value))

            On Error GoTo 0
            ' After the delete the saved position may lie past the new last row; Ridimensiona then
            ' skips restoring it.
            Ridimensiona()


        End If
    End Sub

    ''' <summary>
    ''' Opens Sm_Conti for the current row's transaction through the shared N_transizione and
    ''' Sede_Passaggio, then hides this form.
    ''' </summary>
    Private Sub Command3_Click()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Cursor = Cursors.AppStarting

        On Error GoTo 0
        On Error GoTo 0
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        LoadForm("Sm_Conti", True)
        Me.Hide()
        Cursor = Cursors.Default

    End Sub

    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub

    ''' <summary>
    ''' Changes the report date of the flagged rows once the typed date has been checked against the
    ''' project.
    ''' </summary>
    Private Sub Command9_Click(eventSender As Object, eventArgs As EventArgs) Handles Command9.Click
        If IsNt(Id_Progetto) Then Exit Sub

        If Not IsDate(DataReport.Text) Then
            MsgBox(S_WrongDate())
            Exit Sub
        End If

        ' A date earlier than LaDataDefProgetto for the project is refused and that project date
        ' is shown after the message; an equal or later date proceeds.
        If DataReport.Text < LaDataDefProgetto(Id_Progetto) Then
            MsgBox(S_WrongDate() & LaDataDefProgetto(Id_Progetto))
            DataReport.Focus()
            Exit Sub
        Else
            Cursor = Cursors.AppStarting
            CambiaDataReport()
            Cursor = Cursors.Default
        End If


    End Sub


    ''' <summary>
    ''' Keyboard shortcuts: F12 clears the column filters, F3 or Ctrl+[ shows help, and Ctrl with Q,
    ''' P, Z or X acts on the current row or on all rows.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

        'Gestisce i tasti di lavoro veloce
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' F12 removes the auto-filter and resets every row to height 19, the same height
        ' Ridimensiona gives the row template.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        ' From here errors are no longer skipped, unlike the F12 branch above.
        On Error GoTo 0
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNt(eventArgs.KeyCode) Then Exit Sub

        ' And binds tighter than Or, so this reads (Ctrl and [) or F3: F3 shows the help with or
        ' without Ctrl.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
            MsgBox(S_InfoCtrlQ_MoveResiduoImpegnato() & vbCrLf & S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())
            Exit Sub
        End If
        On Error GoTo 0
        ' Everything below needs Ctrl held down.
        If Not eventArgs.Control Then Exit Sub
        ' P_Badge is cleared first so a row without a badge does not keep the previous row's
        ' value.
        P_Badge = ""
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
            P_Badge = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
        End If

        ' Ctrl+Q refuses a row whose report date is before or equal to LaDataDefProgetto of that
        ' row's own project; only a later date opens M_MovimentiMae.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Q Then

            If CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value) < LaDataDefProgetto(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value) Then
                MsgBox(S_WrongDate())

                Exit Sub
            End If
            If CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataReport").Value) = LaDataDefProgetto(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value) Then
                MsgBox(S_WrongDate())

                Exit Sub
            End If

            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            LoadForm("M_MovimentiMae", True)
            Me.Hide()
        End If

        ' Ctrl+P sets the same shared transaction number and site, then prints through StampaCover
        ' without leaving this form.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.P Then

            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            StampaCover()
        End If
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Ctrl+Z, after confirmation, sends one UPDATE per grid row keyed on that row's first
        ' cell; a failing UPDATE is skipped so the loop still reaches the last row.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then


            If MsgBox(S_Ask_SelectAll(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update partitadoppia set Seleziona = 1 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells(0).Value
                EseguiSqlComm(sql)
EOFSeleziona:
                C_rig = C_rig + 1
            Loop

            On Error GoTo 0
            ' The reload makes the new flags appear in the Seleziona column.
            Ridimensiona()
        End If


        ' Ctrl+X mirrors Ctrl+Z, setting the flag back to 0 for every grid row.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then


            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count

                sql = "update partitadoppia set seleziona =0 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells(0).Value
                EseguiSqlComm(sql)
eliminabidiend:
                C_rig = C_rig + 1
            Loop

            On Error GoTo 0
            Ridimensiona()
        End If
        Cursor = Cursors.Default
        Exit Sub

    End Sub

    ''' <summary>
    ''' Clicking the Seleziona checkbox writes its new state straight to the database.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error GoTo 0
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        ' Clicks in any other column are ignored.
        Select Case DataGrid1.Columns(e.ColumnIndex).Name
            Case "Seleziona"

            Case Else
                Exit Sub
        End Select

        Dim D_status As Integer
        ' ControllaCheckCell returns the status to store, which goes into the UPDATE below as a
        ' number.
        D_status = ControllaCheckCell(DataGrid1, e.ColumnIndex)

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' The UPDATE is keyed on transaction number and site, so every record sharing both gets
        ' the same flag, not just the clicked row.
        sql = "update partitadoppia set Seleziona = " & D_status & " where  numerotransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        sql &= vbCrLf & " and idsede = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        EseguiSqlComm(sql)

        On Error GoTo 0
        Ridimensiona()
    End Sub


    Private Sub DataReport_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataReport.Enter
        With DataReport
            ' Selecting the whole text on entry lets typing replace the date instead of appending
            ' to it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataReport_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataReport.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim W_Data As String
        Dim S_Data As Boolean
        ' On Enter, Formatta_data rewrites the typed text and reports through S_Data whether it is
        ' a valid date.
        If KeyAscii = 13 Then
            If IsNt(Me.DataReport.Text) Then

            Else
                W_Data = DataReport.Text
                Formatta_data(W_Data, S_Data)
                ' An invalid date keeps focus in the box; a valid one replaces the entry with the
                ' formatted text and moves focus to the enabled Command9.
                If S_Data = False Then
                    DataReport.Focus()
                Else
                    DataReport.Text = W_Data
                    Command9.Enabled = True
                    Command9.Focus()

                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Choosing a currency stores its id in C_Valuta and reloads the grid and totals filtered by
    ''' it.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        Ridimensiona()
    End Sub

    Private Sub DCValute_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCValute.Enter

        On Error GoTo 0
        ' Redisplays the description of the currency currently in C_Valuta, looked up by id, and
        ' selects it for overtyping.
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            DCValute.Select(0, Len(DCValute.Text))
        End With
    End Sub

    Private Sub DCValute_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = 13 Then
            On Error GoTo 0

            ' Enter discards whatever was typed, shows the stored currency again and reloads.
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Ridimensiona()
        End If
    End Sub

    Private Sub DCValute_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCValute.KeyUp
        ' Delete without Shift clears the currency filter, so the reload shows all currencies of
        ' the project.
        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = Nothing
            Ridimensiona()
        End If

    End Sub

    Private Sub Movimenti_OutOfRange_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load



        TraduciFormMovimenti_OutOfRange()

        ' Loading always starts with no currency filter.
        C_Valuta = Nothing

        ' The combo offers only the currencies that occur in this project's records, each once
        ' through GROUP BY, sorted by description.
        TblInput = " SELECT  partitadoppia.IdValuta, "
        TblInput &= " valute.Descrizione"
        TblInput &= " FROM partitadoppia left JOIN"
        TblInput &= " valute ON valute.Id = partitadoppia.IdValuta"
        TblInput &= " where idprogettorendiconto = " & Id_Progetto
        TblInput &= " GROUP BY partitadoppia.IdValuta, "
        TblInput &= " valute.Descrizione"
        TblInput &= " ORDER BY "
        TblInput &= " valute.Descrizione"

        CaricaCB(DCValute, TblInput, "Descrizione", "IdValuta")

        On Error GoTo 0


        tblinput1 = " SELECT  partitadoppia.idgruppo, gruppicoge.budgetitem,gruppicoge.dettagli, gruppicoge.idgruppo"
        tblinput1 += " FROM   partitadoppia   left JOIN gruppicoge "
        tblinput1 += " ON gruppicoge.idgruppo = partitadoppia.idgruppo "
        tblinput1 &= " where idprogettorendiconto = " & Id_Progetto
        tblinput1 += " GROUP BY partitadoppia.idgruppo, gruppicoge.budgetitem,gruppicoge.dettagli,gruppicoge.idgruppo"
        tblinput1 += " ORDER BY gruppicoge.budgetitem, gruppicoge.dettagli"


        Ridimensiona()

        ' The project title is read from the first loaded row, so it stays unchanged when no rows
        ' match.
        If Not IsNt(DataGrid1.Rows.Count) Then Progetto.Text = DataGrid1.Rows(0).Cells("Progetto").Value


        On Error GoTo 0


    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database, applying project, currency and date-window filters,
    ''' then formats columns, refreshes totals and restores the saved position.
    ''' </summary>
    Private Sub Ridimensiona()

        sql = "SELECT "
        sql &= vbCrLf & " cast((P.seleziona) as Bit) as Seleziona, "
        sql &= vbCrLf & " P.IDTransazione,"
        sql &= vbCrLf & " P.Datareport, "
        sql &= vbCrLf & " P.NumeroTransazione, "
        sql &= vbCrLf & " P.Description,"
        sql &= vbCrLf & " P.Ref_Nr, "
        sql &= vbCrLf & " P.IdValuta, "
        sql &= vbCrLf & " V.Descrizione, "
        sql &= vbCrLf & " P.ImportoDepositi, "
        sql &= vbCrLf & " P.ImportoPrelievi, "
        sql &= vbCrLf & " P.EuroDepositi, "
        sql &= vbCrLf & " P.EuroPrelievi, "
        ' Exchange rate as local amount over euro amount; for example 1500 local against 1000 euro
        ' gives 1.5, and a row with zero euro gets 1 instead of a division by zero.
        sql &= vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        sql &= vbCrLf & " P.IdProgettorendiconto, "
        sql &= vbCrLf & " Progetti.TitoloBreve as Progetto, "
        sql &= vbCrLf & " C.contoreport, "
        sql &= vbCrLf & " C.nomeconto, "
        sql &= vbCrLf & " P.IdSede, "
        sql &= vbCrLf & " E.Città, "
        sql &= vbCrLf & " P.seziva "
        sql &= vbCrLf & ", P.NumeroFatturaAcquisto "
        sql &= vbCrLf & ", P.DataFattura "
        sql &= vbCrLf & ", P.DataTransazione, P.badge "
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " PartitaDoppia AS P LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql &= vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        sql &= vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql &= vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        sql &= vbCrLf & " LEFT JOIN contatti  ON P.Idcontatto = Contatti.idcontatto "
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " idprogettorendiconto = " & Id_Progetto
        If Not IsNt(C_Valuta) Then
            sql &= vbCrLf & " and (idValuta = " & C_Valuta & ")"
        End If
        ' Keeps only records outside the project period: with start and extension dates the
        ' condition is (DataReport before start OR after extension); with only a start date, only
        ' earlier records; with only an extension date, only later ones; with neither, all project
        ' records.
        Dim DataStart_Progetto As Date = F_DateStart(Id_Progetto)

        If Not IsNt(DataStart_Progetto) Then
            sql &= vbCrLf & " and (P.DataReport < " & MinoreStringaData(DataStart_Progetto)
            ' The same variable is reused to hold the extension date.
            DataStart_Progetto = F_DateProroga(Id_Progetto)
            If Not IsNt(DataStart_Progetto) Then
                sql &= vbCrLf & " OR P.DataReport > " & StringaData(DataStart_Progetto)
            End If
            sql &= vbCrLf & ")"
        Else
            DataStart_Progetto = F_DateProroga(Id_Progetto)
            If Not IsNt(DataStart_Progetto) Then
                sql &= vbCrLf & " and P.DataReport > " & StringaData(DataStart_Progetto)
            End If
        End If

        sql += vbCrLf & " ORDER BY P.Datareport, P.NumeroTransazione"
        ' Apri_Cs must run before the command is created from cs.
        Apri_Cs()

        Dim DTGrid As New System.Data.DataTable

        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDatagrid1 = Command.CommandText

        DTGrid.Clear()
        DTGrid.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim BSData As New BindingSource(DTGrid, Nothing)

        DataGrid1.ReadOnly = False
        ' A BindingSource lies between the table and the grid so the auto-filter header cells can
        ' filter the rows.
        DataGrid1.DataSource = BSData

        If Not DataGrid1.DataSource Is Nothing Then

            Dim column As DataGridViewColumn
            For Each column In DataGrid1.Columns
                ' Each column gets an auto-filter header cell, which F12 in DataGrid1_KeyUp
                ' clears.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)
            Next column

        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)
        ' The grid goes back to read-only once the connection is closed; every column is also made
        ' read-only below.
        DataGrid1.ReadOnly = True

        On Error GoTo 0

        ' Header translation and totals run before the fixed formatting below, so the headers set
        ' afterwards for columns 8 to 11 are the ones displayed.
        TraduciFormDataGrid_movimenti_OutOfRange()
        Calcola_totali()

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Indexes follow the SELECT order: 0 Seleziona, 1 IDTransazione, 6 IdValuta, 8 to 11 the
        ' amounts, 12 Tasso, 13 to 14 project fields, 17 IdSede, 19 seziva; changing the column
        ' list means changing these lines.
        DataGrid1.Columns(0).Width = 50
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 90
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).Width = 250
        DataGrid1.Columns(5).Width = 130
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(7).Width = 70

        DataGrid1.Columns(8).Width = 120
        DataGrid1.Columns(9).Width = 120
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120

        DataGrid1.Columns(8).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(9).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(10).HeaderText = "Dare in €"
        DataGrid1.Columns(11).HeaderText = "Avere in €"
        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Visible = False
        DataGrid1.Columns(15).Width = 120

        DataGrid1.Columns(16).Width = 250
        DataGrid1.Columns(17).Visible = False
        DataGrid1.Columns(18).Width = 80
        DataGrid1.Columns(19).Visible = False
        ' These widths override the 120 set above for the four amount columns.
        For i = 8 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        For i = 12 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        Cursor = Cursors.Default
        On Error GoTo 0
        ' Clears the default selection of the first row.
        If DataGrid1.Rows.Count > 0 Then DataGrid1.Rows(0).Selected = False
        ' The position is restored only when both saved indexes fit the new row count; for
        ' instance, after deleting the last of ten rows PosDgv1 is 9 against 9 rows and nothing is
        ' restored.
        If Not IsNt(PosDgv1) AndAlso PosDgv1 < DataGrid1.Rows.Count AndAlso PosStart1 < DataGrid1.Rows.Count Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    Private Sub Movimenti_OutOfRange_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo 0
        ' Id_conto is reset before Back_Form runs.
        Id_conto = 0
        Back_Form()
    End Sub

    ''' <summary>
    ''' For every row with Seleziona ticked, sets the typed report date on all records with the same
    ''' transaction number and site.
    ''' </summary>
    Private Sub CambiaDataReport()
        If IsNt(Id_Progetto) Then Exit Sub
        On Error GoTo 0
        C_rig = 0
        Do Until C_rig = DataGrid1.Rows.Count
            If DataGrid1.Rows(C_rig).Cells("Seleziona").Value Then
                sql = "update partitadoppia "
                sql = sql & vbCrLf & " set DataReport = " & StringaData(CDate(DataReport.Text))
                sql = sql & vbCrLf & " where  numerotransazione =" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                ' From the first UPDATE onwards a failing statement jumps to ErrExecSql, whose
                ' Resume Next continues with the following row.
                On Error GoTo ErrExecSql
                EseguiSqlComm(sql)
            End If

            C_rig = C_rig + 1
        Loop
        ' After the reload, records whose new date lies inside the project period no longer match
        ' the filter and leave the grid.
        Ridimensiona()
        Exit Sub
ErrExecSql:
        Resume Next
    End Sub

    Private Sub Movimenti_OutOfRange_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error GoTo 0
        ' The grid follows the form's width and height, keeping fixed margins, and the title label
        ' spans the full width.
        DataGrid1.Width = Me.Width - 19
        If Not IsNt(Me.Height - DataGrid1.Top - 54) Then DataGrid1.Height = Me.Height - DataGrid1.Top - 54
        Label21.Width = Me.Width

        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub

    ''' <summary>
    ''' Sets button and label captions from Id_LinguaClient; any code other than EN, ES, PO or FR
    ''' gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormMovimenti_OutOfRange()
        On Error GoTo 0
        Select Case Id_LinguaClient
            Case "EN"

                Command1.Text = "Divert spent"
                Command9.Text = "Change Report Date"

                Label10.Text = "Report Date"
                Label13.Text = "Debit"
                Label14.Text = "Credit"

                Label21.Text = "Accounting records"

                Label3.Text = "Currency"
                Label5.Text = "Euro"
                Label7.Text = "Currency"

            Case "ES"

                'SPANISH

                Command1.Text = "Asignar el gasto"
                Command9.Text = "Cambio de Datos de Informe"

                Label10.Text = "Informe Fecha"
                Label13.Text = "Débito"
                Label14.Text = "Haber"

                Label21.Text = "Registros contables"

                Label3.Text = "Moneda"
                Label5.Text = "Euro"
                Label7.Text = "Moneda"

            Case "PO"
                'PORTUGUESE

                Command1.Text = "Distribuir gastos"

                Command9.Text = "Correção Fecha de relatório"

                Label10.Text = "Data do relatório"
                Label13.Text = "Débito"
                Label14.Text = "Have"

                Label21.Text = "Transacções contábeis"

                Label3.Text = "Moeda"
                Label5.Text = "Euro"
                Label7.Text = "Moeda"

            Case "FR"

                Command1.Text = "Distribuer les dépenses"

                Command9.Text = "Change date Rapport "
                Label10.Text = "Date du rapport"
                Label13.Text = "Donner"
                Label14.Text = "Crédit"

                Label21.Text = "Mouvements Comptables"

                Label3.Text = "Devise"
                Label5.Text = "Euro"
                Label7.Text = "Devise"

            Case Else

                'ITALIANO

                Command1.Text = "Ripartisci spesa"

                Command9.Text = "Cambia Data Report"
                Label10.Text = "Data report"
                Label13.Text = "Dare"
                Label14.Text = "Avere"

                Label21.Text = "Movimenti Contabili"

                Label3.Text = "Valuta"
                Label5.Text = "Euro"
                Label7.Text = "Valuta"

        End Select

    End Sub

End Class
