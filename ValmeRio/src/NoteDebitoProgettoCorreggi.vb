' Lets the user correct and repost the debit-note lines of one registered transaction, identified
' by the shared N_transizione and Sede_Passaggio. On load, Ridimensiona fills a grid of per-date
' totals and a grid of detail lines from NoteDiDebito, and sets the shared Id_Progetto from the
' current detail row; the budget-item and report-date combos are then queried with that project.
' If partitadoppia has no postings for the transaction, the lines are released and the form
' closes. Double-clicking a line copies it into the edit fields, Enter or Tab walks those fields
' and saves through Salvataggio, and Command1 deletes the line. Command2 checks the dates,
' rebuilds the double-entry postings in MemorizzaContabilità, recreates the NotaDebitoDef view and
' prints it through AccessReport. Intestazione and CorpoNota lay out a paged note on an Excel
' sheet through MyXl, sharing page and row counters kept as fields.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ADODB
Friend Class NoteDebitoProgettoCorreggi
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Per-date totals of EuroDepositi shown in DataGrid1. Ridimensiona swaps in a new table on
    ''' every reload, so any reference kept from before a reload points at stale rows.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
    ''' <summary>
    ''' Detail lines shown in DataGrid2, also replaced on every reload. Its column order comes from
    ''' the select list in Ridimensiona, and the positional column setup there depends on that
    ''' order.
    ''' </summary>
    Public WithEvents NoteDebito As DataTable = New DataTable
    Dim Valore_Data As String
    ''' <summary>
    ''' SQL text that Ridimensiona last used to fill DataGrid2 (this field) and DataGrid1 (the next
    ''' one).
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    Dim StringaExportDataGrid1 As String
    Private Command As SqlCommand = New SqlCommand()
    ''' <summary>
    ''' First displayed row (PosStart1) and current row (PosDgv1) of DataGrid1. They are saved
    ''' before a reload so that Ridimensiona can scroll back and reselect the same row afterwards.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    ''' <summary>
    ''' Scroll position and current row of DataGrid2, recorded by its key and double-click handlers.
    ''' </summary>
    Dim PosStart2 As Double
    Dim PosDgv2 As Double
    Dim Risultato_Data As Boolean
    ''' <summary>
    ''' Step added to the progress bar for each note line: ProgressBar1.Maximum divided by the line
    ''' count. PP is the running bar value, and MemorizzaContabilità keeps it at or below Maximum.
    ''' </summary>
    Dim Passi As Double
    Dim PP As Double
    ''' <summary>
    ''' DateControllo is a scratch date shared by several handlers. DataComodo holds the day after
    ''' DataFine.
    ''' </summary>
    Dim DateControllo As Date
    Dim DataComodo As Date
    ''' <summary>
    ''' idAutoNumber of the detail line loaded by a double-click. Salvataggio and Command1 act on
    ''' this line, and Salvataggio sets the value back to 0 afterwards.
    ''' </summary>
    Dim Id_Riga As Integer
    ''' <summary>
    ''' Rig and Col are the target cell for each header value in Intestazione. N counts the body
    ''' lines already written on the current page, and m is the sheet row offset where that page
    ''' starts.
    ''' </summary>
    Dim Rig As Short
    Dim N As Short
    Dim m As Short
    Dim Col As Short
    Dim iii As Double
    ''' <summary>
    ''' Sheet row just below the last body line written by CorpoNota.
    ''' </summary>
    Dim UltimaRig As Integer
    ''' <summary>
    ''' idconto of the budget item, taken from DCBItem or from a double-clicked line. Salvataggio
    ''' writes it into the line only when IsNt does not flag it.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' idcontatto chosen in DataCombo2 or read from the idprogettoadmin of a double-clicked line.
    ''' </summary>
    Dim C_Contatto As Double
    ''' <summary>
    ''' Running sum of eurodepositi, increased by each CorpoNota call.
    ''' </summary>
    Dim C_TotaleImponibile As Decimal
    ''' <summary>
    ''' Zero-based index of the printed page. Page p starts at sheet row p × righe_pagina; max_rig
    ''' is the highest line index on a page, and prima_riga_articolo is the offset of the first body
    ''' row.
    ''' </summary>
    Dim Pagina As Double
    Dim max_rig As Double
    Dim righe_pagina As Double
    Dim prima_riga_articolo As Double
    ''' <summary>
    ''' Scratch text handed to ControllaVirgola before the amount fields are formatted with
    ''' FormatNumber.
    ''' </summary>
    Dim ImportoConVirgola As String

    ''' <summary>
    ''' Fills DataCombo2 with the contacts that co-finance budget item C_Conto. GROUP BY keeps one
    ''' entry per contact even when the contact has several BudgetsCoFinanziati rows. It then shows
    ''' the name of the contact already held in C_Contatto. It returns at once when IsNt flags
    ''' C_Conto.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        If IsNt(C_Conto) = True Then
            Exit Sub
        End If
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        ' The display field is nomesocietà and the value field is idcontatto, so SelectedValue
        ' gives the contact id.
        CaricaCB(Me.DataCombo2, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        If IsNt(C_Contatto) = False Then
            ' Errors from the name lookup are ignored, so a contact that cannot be found leaves
            ' the combo text unchanged.
            Me.DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Stores the chosen idconto in C_Conto, which Salvataggio writes back to the line. Focus then
    ''' moves to quotaForfait to continue the Enter/Tab entry chain.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If Me.DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Conto = CDbl(Me.DCBItem.SelectedValue)
        ' Rewrites the text to the item's display string, which is the code followed by the
        ' account name as built in the Load query.
        Me.DCBItem.Text = Me.DCBItem.GetItemText(Me.DCBItem.SelectedItem)

        If IsNt(C_Conto) = False Then
            Me.quotaForfait.Focus()
        End If
        Exit Sub
    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
        ' Selects the whole text so that typing replaces the current value.
        Me.DCBItem.Select(0, Len(Me.DCBItem.Text))
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Key code 13 is Enter and 9 is Tab. Either one moves on to quotaForfait once a budget
        ' item is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Conto) = False Then
                Me.quotaForfait.Focus()
            End If
        End If
        Exit Sub
    End Sub


    ''' <summary>
    ''' Takes the chosen report date and checks it with DataValiditaProgetto against Id_Progetto. A
    ''' rejected date only shows S_NonElDate; processing continues. It then refreshes DataComodo,
    ''' reloads the grids, and enables and focuses Command2 so the note can be posted.
    ''' </summary>
    Private Sub DCInterim_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCInterim.SelectionChangeCommitted
        If Me.DCInterim.SelectedValue Is Nothing Then
            Exit Sub
        Else
            ' CDate is applied to the combo text, so text that is not a date raises an error here,
            ' and this handler has no local error handler.
            DateControllo = CDate(Me.DCInterim.Text)
        End If
        If Not IsDate(DateControllo) Then
            Valore_Data = DateControllo
            FormatData(Valore_Data, Risultato_Data)
            Me.DCInterim.Text = Valore_Data
        End If
        ' Rebuilt from its year, month and day parts, which drops any time portion.
        DateControllo = DateSerial(Year(Me.DCInterim.Text), Month(Me.DCInterim.Text), Day(Me.DCInterim.Text))
        If IsDate(Me.DCInterim.Text) = True And DataValiditaProgetto(CDate(Me.DCInterim.Text), Id_Progetto) = False Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If
        ' DateSerial rolls an overflowing day over, so the 31st of a 31-day month gives the 1st of
        ' the next month.
        DataComodo = DateSerial(Year(Me.DataFine.Text), Month(Me.DataFine.Text), Day(Me.DataFine.Text) + 1)
        Call Riesegui()
        Me.Command2.Enabled = True
        Me.Command2.Focus()

    End Sub

    ''' <summary>
    ''' Entering the field also enables Command2.
    ''' </summary>
    Private Sub DCInterim_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCInterim.Enter
        Me.DCInterim.Select(0, Len(Me.DCInterim.Text))
        Me.Command2.Enabled = True
    End Sub

    Private Sub DCInterim_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCInterim.KeyPress
        ' Enter or Tab repeats the project-validity warning for a typed date and moves to Command2
        ' without reloading the grids. Text that is not a date is ignored here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsDate(Me.DCInterim.Text) = True Then
                If IsDate(Me.DCInterim.Text) = True And DataValiditaProgetto(CDate(Me.DCInterim.Text), Id_Progetto) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If
                Me.Command2.Enabled = True
                Me.Command2.Focus()
            End If
        End If
        Exit Sub
    End Sub


    ''' <summary>
    ''' Re-enables Command2. Command2_Click calls it after a posting run that left Errore False.
    ''' </summary>
    Private Sub Azzera()
        Me.Command2.Enabled = True
    End Sub

    ''' <summary>
    ''' Acts only on a column named seleziona. ControllaCheckCell supplies the value stored in
    ''' Seleziona for the clicked line. Ridimensiona then reloads both grids, which resets scrolling
    ''' and selection, so the saved scroll and row positions are put back afterwards.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        Dim Dgv1 As String
        Dim Controllo As Integer
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        Dgv1 = DataGrid1.Columns(e.ColumnIndex).Name
        Select Case LCase(Dgv1)
            Case "seleziona"
                Controllo = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                ' Positions are captured before the update and reload, because the rebinding in
                ' Ridimensiona loses them.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                sql = "update NoteDiDebito set Seleziona= " & Controllo
                sql = sql & vbCrLf & " where  idAutoNumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idAutoNumber").Value
                EseguiSqlComm(sql)

                On Error Resume Next
                Call Ridimensiona()

                On Error Resume Next
                ' Clears the selection on the first row, scrolls back to the saved first row, and
                ' reselects the row that was current before.
                DataGrid1.Rows(0).Selected = False
                If IsNt(PosDgv1) = False Then
                    DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
                    DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
                    DataGrid1.Rows(0).Selected = False
                    DataGrid1.Rows(PosDgv1).Selected = True
                End If
        End Select
        Exit Sub
    End Sub
    ''' <summary>
    ''' Reloads both grids for transaction N_transizione at site Sede_Passaggio and is the central
    ''' refresh after each change. It also sets Id_Progetto and DataEmissione from the current
    ''' detail row, so Load must call it before anything that queries by Id_Progetto.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        ' One row per DataTransazione with the summed EuroDepositi. The inner join with conti
        ' leaves out note lines whose idconto has no matching account.
        sql = "Select "
        sql = sql & vbCrLf & "  DataTransazione,"
        sql = sql & vbCrLf & "  sum (EuroDepositi)"
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato=" & N_transizione
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & "  IdSedeRegistrato=" & Sede_Passaggio
        sql = sql & vbCrLf & "  group by "
        sql = sql & vbCrLf & "  DataTransazione"
        sql = sql & vbCrLf & "  order by "

        sql = sql & vbCrLf & "  DataTransazione"

        ' Opens the shared connection cs. A new command is created from it for each query and
        ' closed again through Cs_close once the grid is bound.
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql

        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()


        DataGrid1.InitializeLifetimeService()
        ' The table is bound through a BindingSource. Each header cell is wrapped in a
        ' DataGridViewAutoFilterColumnHeaderCell and given a 10.2-pixel font.
        Dim Carica_Menu As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Carica_Menu
        If Not DataGrid1.DataSource Is Nothing Then
            For Each f As DataGridViewColumn In DataGrid1.Columns
                f.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(f.HeaderCell)
                f.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If
        ' 19 is the same row height that F12 restores in the KeyUp handlers.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        ' The grid is writable only while binding and is read-only again afterwards.
        DataGrid1.ReadOnly = True

        '-------------------------DataGrid2-----------------
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber,"
        sql = sql & vbCrLf & "  progetti.titolobreve,"
        sql = sql & vbCrLf & "  IDNota,"
        ' Normalises Seleziona to a bit: a stored 1 or -1 becomes 1, and any other value, null
        ' included, becomes 0. The grid then shows a check box.
        sql = sql & vbCrLf & " CAST(CASE WHEN NoteDiDebito.Seleziona=1 or NoteDiDebito.Seleziona=-1 THEN 1 ELSE 0 END AS BIT) as Seleziona,"
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
        sql = sql & vbCrLf & "  conti.nomeconto,"
        sql = sql & vbCrLf & "  NoteDiDebito.IDContocp,"
        sql = sql & vbCrLf & "  conti1.nomeconto as NomeContoCp,"
        sql = sql & vbCrLf & "  DataTransazione,"
        sql = sql & vbCrLf & "  QuotaForfait,"
        sql = sql & vbCrLf & "  EuroImponibile,"
        sql = sql & vbCrLf & "  EuroDepositi,"
        sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
        sql = sql & vbCrLf & "  conti.idprogetto, "
        sql = sql & vbCrLf & "  NoteDiDebito.DataNotaDebito,notedidebito.idprogettoadmin "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & "  inner join progetti "
        sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
        ' conti is joined a second time as conti1 to fetch the counterpart account name. Inner
        ' joins drop lines that lack either account.
        sql = sql & vbCrLf & "  inner join conti as conti1 "
        sql = sql & vbCrLf & "  on conti1.idconto = notedidebito.idcontocp "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato=" & N_transizione
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & "  IdSedeRegistrato=" & Sede_Passaggio
        sql = sql & vbCrLf & "  order by "
        ' Lines are sorted by project short title, then by account name.
        sql = sql & vbCrLf & "  progetti.titolobreve,"
        sql = sql & vbCrLf & "  conti.nomeconto"

        Apri_Cs()
        NoteDebito = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText
        NoteDebito.Clear()
        NoteDebito.Load(Command.ExecuteReader())
        Command.Dispose()


        DataGrid2.InitializeLifetimeService()
        Dim Carica_Note As New BindingSource(NoteDebito, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = Carica_Note
        If Not DataGrid2.DataSource Is Nothing Then
            For Each f2 As DataGridViewColumn In DataGrid2.Columns
                f2.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(f2.HeaderCell)
                f2.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next

        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid2.ReadOnly = True

        On Error Resume Next
        ' Id_Progetto comes from whichever detail row is current after binding. Carica_DateReport,
        ' the Load combo query and MemorizzaContabilità all use this shared value. DataEmissione
        ' is filled from the same row's DataNotaDebito.
        Id_Progetto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogetto").Value
        Me.DataEmissione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataNotaDebito").Value
        DateControllo = DateSerial(Year(Me.DataEmissione.Text), Month(Me.DataEmissione.Text), Day(Me.DataEmissione.Text))
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        ' These indices follow the select list: 0 idAutoNumber, 2 IDNota, 3 Seleziona, 4 IDConto,
        ' 6 IDContocp and 13 idprogetto are hidden. Columns 14 DataNotaDebito and 15
        ' idprogettoadmin keep their default settings. Reordering the query shifts all of these.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 200
        DataGrid2.Columns(2).Visible = False
        DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(4).Visible = False
        DataGrid2.Columns(5).Width = 150
        DataGrid2.Columns(6).Visible = False
        DataGrid2.Columns(7).Width = 150
        DataGrid2.Columns(8).Width = 100
        DataGrid2.Columns(9).Width = 70
        DataGrid2.Columns(10).Width = 120
        DataGrid2.Columns(11).Width = 120
        DataGrid2.Columns(12).Width = 400
        DataGrid2.Columns(13).Visible = False


        DataGrid2.Columns(1).HeaderText = "Progetto"
        DataGrid2.Columns(2).HeaderText = "N.Nota"
        DataGrid2.Columns(3).HeaderText = "Emetti"
        DataGrid2.Columns(5).HeaderText = "Budget Item "
        DataGrid2.Columns(7).HeaderText = "Budget Item " & vbCrLf & " C/partita"
        DataGrid2.Columns(8).HeaderText = "Data Nota "
        DataGrid2.Columns(9).HeaderText = " Quota" & vbCrLf & "forfait"
        DataGrid2.Columns(10).HeaderText = "Imponibile" & vbCrLf & "forfait"
        DataGrid2.Columns(11).HeaderText = "Importo"
        DataGrid2.Columns(12).HeaderText = "Descrizione "
        ' Columns 9 to 11 (quota, taxable base, amount) are right-aligned with thousands grouping
        ' and two decimals. For example, 1234.5 shows as 1,234.50, with separators that depend on
        ' the culture.
        For i = 9 To 11
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        DataGrid2.Columns(0).Width = 120
        DataGrid2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        For i = 2 To 2
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i

        ' DataGrid1 has two query columns: 0 is DataTransazione and 1 is the summed EuroDepositi,
        ' formatted below.
        DataGrid1.Columns(0).Width = 88
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        For i = 2 To 2
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 100
        Next i
        For i = 1 To 1
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next i

        ' Restores DataGrid1's scroll position and row selection, as CellMouseClick does, for
        ' callers that saved PosStart1 and PosDgv1.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        ' Header translation runs last, after the columns exist.
        Call TraduciFormDataGrid_NoteDebitoProgettoCorreggi()
    End Sub
    ''' <summary>
    ''' After confirmation, deletes the line loaded by the last double-click and reloads both grids.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        If IsNt(Id_Riga) = True Then
            Exit Sub
        End If

        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            sql = "delete "
            sql = sql & vbCrLf & "  from NoteDiDebito where idAutoNumber=" & Id_Riga
            EseguiSqlComm(sql)
            Call Riesegui()
        End If

    End Sub

    ''' <summary>
    ''' Validates in order: project and end date, issue date, report date, end date, and then
    ''' whether ControllaDataNotaDebito accepts the issue date. Each failure sets the shared Errore
    ''' flag and stops. The report is printed only if Errore is still False after
    ''' MemorizzaContabilità.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        If IsNt(Id_Progetto) = True Or IsNt(DataFine) = True Then
            Exit Sub
        End If
        If IsDate(Me.DataEmissione.Text) = False Then
            Errore = True
            Exit Sub
        End If

        If IsDate(Me.DCInterim.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Me.DCInterim.Focus()
            Exit Sub
        End If
        If IsDate(Me.DataFine.Text) = False Then
            Errore = True
            Exit Sub
        End If
        DateControllo = CDate(Me.DataEmissione.Text)

        If ControllaDataNotaDebito(DateControllo) = True Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            ' A rejected issue date is replaced with the date returned by LeggiDataNotaDebito, so
            ' the user can retry with that value.
            Me.DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
            Errore = True
            Exit Sub
        End If
        DataComodo = DateSerial(Year(Me.DataFine.Text), Month(Me.DataFine.Text), Day(Me.DataFine.Text) + 1)

        ' Errore is cleared here, so the check after posting reflects only what happens from this
        ' point on.
        Errore = False


        Call MemorizzaContabilità()
        On Error Resume Next
        If Errore = False Then
            Call Azzera()
            Me.Cursor = Cursors.AppStarting
            ' The report reads the NotaDebitoDef view that MemorizzaContabilità has just
            ' recreated, so posting must come before printing. The cursor shows AppStarting while
            ' it runs.
            AccessReport(Percorso_db, "NotaDebitoDef", 2)
            Me.Cursor = Cursors.Default
        End If


    End Sub
    Private Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command3.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the 'Report' dates of project Id_Progetto whose IdData is on or before the project's
    ''' IdDateEnd or IdDateProroga. The four OR branches together amount to IdData &lt;= either
    ''' date.
    ''' </summary>
    Private Sub Carica_DateReport()

        Me.Cursor = Cursors.Default
        sql = "SELECT Periodo, IdData, DateReport.ID, KindOfReport "
        sql = sql & vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID "
        sql = sql & vbCrLf & " WHERE (((DateReport.IdData)<[progetti].[IdDateProroga]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
        sql = sql & vbCrLf & " OR (((DateReport.IdData)<[progetti].[IdDateEnd]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
        sql = sql & vbCrLf & " OR (((DateReport.IdData)=[progetti].[IdDateEnd]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
        sql = sql & vbCrLf & " OR (((DateReport.IdData)=[progetti].[IdDateProroga]) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report'))"

        sql = sql & vbCrLf & " ORDER BY DateReport.Periodo"
        ' The combo displays IdData and carries Periodo as its value. Rows are sorted by Periodo.
        CaricaCB(Me.DCInterim, sql, "IdData", "Periodo")
        On Error Resume Next
        ' The text is cleared so that no date appears chosen. Load later fills it from the
        ' existing postings.
        Me.DCInterim.Text = ""
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Refreshes DataComodo from DataFine and reloads both grids. It is called after a save, a
    ''' delete, a Ctrl+S toggle or a report-date choice.
    ''' </summary>
    Private Sub Riesegui()
        If IsDate(DataComodo) = False Then
            Exit Sub
        End If
        DataComodo = DateSerial(Year(Me.DataFine.Text), Month(Me.DataFine.Text), Day(Me.DataFine.Text) + 1)
        Call Ridimensiona()
    End Sub


    ''' <summary>
    ''' Only records the chosen contact id and its display text. Nothing else is refreshed.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If Me.DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Contatto = CDbl(Me.DataCombo2.SelectedValue)
            Me.DataCombo2.Text = Me.DataCombo2.GetItemText(Me.DataCombo2.SelectedItem)

            On Error Resume Next
        End If
        Exit Sub
    End Sub


    ''' <summary>
    ''' When IsNt does not flag C_Conto, focus leaves at once for quotaForfait. The contact combo
    ''' therefore takes input only while no budget item is set.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo2.Enter

        If IsNt(C_Conto) = True Then
            Exit Sub
        End If
        If IsNt(C_Conto) = False Then
            Me.quotaForfait.Focus()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' Only Enter moves on to quotaForfait. Every other key is left to the combo.
        If Asc(e.KeyChar) = 13 Then
            On Error Resume Next
            If IsNt(C_Conto) = False Then
                Me.quotaForfait.Focus()
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Copies the current detail line into the edit fields and remembers its idAutoNumber in
    ''' Id_Riga, which Salvataggio and Command1 need. The three amounts are shown with two decimals.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid2.DoubleClick
        Dim Dgv2 As String


        On Error Resume Next
        If IsNt(DataGrid2.Rows.Count) = True Then
            Exit Sub
        End If
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        Id_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value

        Me.Ref_Nr.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("descrizione").Value
        Me.quotaForfait.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("quotaForfait").Value, 2)
        Me.ImponibileForfait.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("EuroImponibile").Value, 2)
        Me.ImportoForfait.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value, 2)

        ' C_Contatto changes only when IsNt does not flag idprogettoadmin. Otherwise the previous
        ' contact stays in place.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettoadmin").Value) = False Then
            C_Contatto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettoadmin").Value
        End If
        If IsNt(C_Contatto) = False Then
            Me.DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

        ' C_Conto is taken from the line, so saving without picking another budget item keeps the
        ' same account. The DCBItem text is built with the same expression as the combo list.
        C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        If IsNt(C_Conto) = False Then
            Me.DCBItem.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Conto)
        End If
        ' Focus on DCBItem starts the Enter/Tab chain through quota, taxable base, amount and
        ' description, which ends in Salvataggio.
        Me.DCBItem.Focus()
        Exit Sub
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        Dim DgvPosition2 As Integer = 0
        Dim DgvScrollingPosition As Integer
        Dim Dgv2 As String

        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        On Error Resume Next
        If IsNt(DataGrid2.Rows.Count) = True Then
            Exit Sub
        End If
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        ' Ctrl+S toggles Seleziona on the current line. When IsNt flags the cell value it is set
        ' to 1, otherwise to 0. The grids are then reloaded.
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.S Then 'S
            If IsNt((DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Seleziona").Value)) = True Then
                sql = "update NoteDiDebito set Seleziona = 1 where  idautonumber=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
            Else
                sql = "update NoteDiDebito set Seleziona=0 where  idautonumber=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
            End If
            EseguiSqlComm(sql)
            Call Riesegui()
            Exit Sub

        End If
        Exit Sub

    End Sub

    Private Sub NoteDebitoProgettoCorreggi_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Call TraduciFormNoteDebitoProgettoCorreggi()
        Me.Command2.Enabled = True
Re_Resume:

        ' Must run first: it sets Id_Progetto, which the budget-item query below and
        ' Carica_DateReport rely on.
        Call Ridimensiona()

        ' Leaves out accounts whose contoreport ends in ".0" or ".00". For example, "3.0" and
        ' "3.00" are excluded, while "3.01" and "30" stay.
        Stringa = " and not (contoreport Like '%.0') " & " and not (contoreport Like '%.00')"

        sql = "select "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " contoreport + ' ' + nomeconto as nomeconto,"
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro  "
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (conti.idprogetto = " & Id_Progetto & Stringa & ")"
        sql = sql & vbCrLf & " ORDER BY contoreport + ' ' + nomeconto "
        ' DCBItem displays the code plus the account name and carries idconto as its value.
        CaricaCB(Me.DCBItem, sql, "NomeConto", "idconto")

        On Error Resume Next

        ' iii holds the transaction number that MemorizzaContabilità uses to delete and rewrite
        ' the postings.
        iii = N_transizione

        Call Carica_DateReport()
        '-Che quando vi sia una sola nota di credito e si vogli stamparla, se si abbandona c quando 
        'si attiva il preview report tutti i campi sono in stato errato,
        'questo perche?non ?ancora stata cancellata

        sql = "Select "
        ' Finds the report dates of the postings already in partitadoppia for this transaction and
        ' site. GROUP BY yields one row per DataReport.
        sql = sql & vbCrLf & "  DataReport"
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  partitadoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  NumeroTransazione=" & iii
        sql = sql & vbCrLf & "  and idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & "  group by "
        sql = sql & vbCrLf & " DataReport "
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no postings, every line of the transaction is released: IDNota is set to 0,
        ' Seleziona to 1, and the registration number and site to 0. The lines then drop out of
        ' this form's queries, and the form closes.
        If rrcd0.EOF Then

            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set IDNota = 0"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato=" & N_transizione
            sql = sql & vbCrLf & "  and  "
            sql = sql & vbCrLf & "  IdSedeRegistrato=" & Sede_Passaggio
            EseguiSqlComm(sql)

            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set Seleziona = 1"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato=" & N_transizione
            sql = sql & vbCrLf & "  and  "
            sql = sql & vbCrLf & "  IdSedeRegistrato=" & Sede_Passaggio
            EseguiSqlComm(sql)

            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set IdSedeRegistrato =0 "
            sql = sql & vbCrLf & ",  IdNumeroTransazioneRegistrato=0"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato=" & N_transizione
            sql = sql & vbCrLf & "  and  "
            sql = sql & vbCrLf & "  IdSedeRegistrato=" & Sede_Passaggio
            EseguiSqlComm(sql)
            Me.Close()
        End If
        On Error Resume Next
        ' DCInterim and DataFine take the first DataReport found. Errors here are ignored.
        Me.DCInterim.Text = rrcd0.Fields("DataReport").Value
        Me.DataFine.Text = rrcd0.Fields("DataReport").Value
        rrcd0.Close()


        On Error Resume Next
        Me.Cursor = Cursors.Default
        ' Shows Id_Nota, the number MemorizzaContabilità writes into IDNota and into each posting
        ' reference.
        Me.NumeroNota.Text = Id_Nota

        Exit Sub
        Resume Re_Resume
    End Sub

    ''' <summary>
    ''' Rebuilds the postings of transaction iii. It reads the note lines, deletes every
    ''' partitadoppia row with that number and site, then, for each line that IsNt does not flag for
    ''' eurodepositi, updates the line and adds two postings. The delete runs before the empty
    ''' check, so with no lines the old postings are removed and none are written.
    ''' </summary>
    Private Sub MemorizzaContabilità()
        Dim ImportoPos As Boolean
        Dim ImportoNeg As Boolean
        PP = 0
        ' Site of the project, returned by Sede_progetto and stamped as competence and
        ' administrative site on both postings.
        C_SedeCompetenza = Sede_progetto(Id_Progetto)
        sql = "Select "
        sql = sql & vbCrLf & "  NoteDiDebito.IDNota, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDContoCp, "
        sql = sql & vbCrLf & "  NoteDiDebito.DataTransazione,"
        sql = sql & vbCrLf & "  NoteDiDebito.NumeroTransazione,"
        sql = sql & vbCrLf & "  NoteDiDebito.IDSede, "
        sql = sql & vbCrLf & "  NoteDiDebito.QuotaForfait,"
        sql = sql & vbCrLf & "  NoteDiDebito.EuroImponibile,"
        sql = sql & vbCrLf & "  NoteDiDebito.EuroDepositi,"
        sql = sql & vbCrLf & "  NoteDiDebito.Descrizione,"
        sql = sql & vbCrLf & "  NoteDiDebito.Seleziona,"
        sql = sql & vbCrLf & "  NoteDiDebito.IdValuta, "
        sql = sql & vbCrLf & "  NoteDiDebito.DataNotaDebito,"
        sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
        sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato,"
        sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber, "
        sql = sql & vbCrLf & "  conti.idprogetto,notedidebito.idprogettoadmin "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato=" & N_transizione
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & "  IdSedeRegistrato=" & Sede_Passaggio
        sql = sql & vbCrLf & "  order by "
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        sql = "delete from partitadoppia where NumeroTransazione =" & iii
        sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
        EseguiSqlComm(sql)

        ' rrcd4 is opened on partitadoppia filtered by idtransazione = 0 and is used only to
        ' AddNew rows.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Call Close_rrcd()
            Exit Sub
        Else
            ' MoveLast runs before RecordCount so the count is known. For example, Maximum 100 and
            ' 4 lines give Passi 25.
            rrcd0.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount

            rrcd0.MoveFirst()

            ProgressBar1.Visible = True
            DateControllo = DataEmissione.Text
            Do While Not rrcd0.EOF
                ' A line flagged by IsNt for eurodepositi gets no updates and no postings, but the
                ' bar still advances at SaltoNota.
                If IsNt(rrcd0.Fields("eurodepositi").Value) = True Then
                    GoTo SaltoNota
                End If

                'Note di debito

                sql = "update "
                ' Five separate updates by idautonumber stamp the line with Id_Nota, the issue
                ' date, Seleziona 0, transaction iii and site Sede_Passaggio. This matches the
                ' filters the view and the grids use.
                sql = sql & vbCrLf & "  NoteDiDebito set IDNota = " & Id_Nota
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & "  idautonumber  =" & rrcd0.Fields("IdAutonumber").Value
                EseguiSqlComm(sql)

                sql = "update "
                sql = sql & vbCrLf & "  NoteDiDebito set DataNotaDebito = " & StringaData(CDate(DataEmissione.Text))
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & "  idautonumber  =" & rrcd0.Fields("IdAutonumber").Value
                EseguiSqlComm(sql)

                sql = "update "
                sql = sql & vbCrLf & "  NoteDiDebito set seleziona = 0"
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & "  idautonumber  =" & rrcd0.Fields("IdAutonumber").Value
                EseguiSqlComm(sql)

                sql = "update "
                sql = sql & vbCrLf & "  NoteDiDebito set IdNumeroTransazioneRegistrato = " & iii
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & "  idautonumber  =" & rrcd0.Fields("IdAutonumber").Value
                EseguiSqlComm(sql)

                sql = "update "
                sql = sql & vbCrLf & "  NoteDiDebito set IdSedeRegistrato = " & Sede_Passaggio
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & "  idautonumber  =" & rrcd0.Fields("IdAutonumber").Value
                EseguiSqlComm(sql)

                'Note di debito


                rrcd4.AddNew()
                ' First posting, on the counterpart account idcontocp. The description is trimmed
                ' and cut to 60 characters; prefixing "" turns a null into empty text. With
                ' Id_Nota 12 the reference is "Nota debito 12/" followed by the issue year.
                rrcd4.Fields("dataTransazione").Value = DataEmissione.Text
                rrcd4.Fields("Description").Value = Mid(Trim("" & rrcd0.Fields("descrizione").Value), 1, 60)
                rrcd4.Fields("Ref_Nr").Value = "Nota debito " & Id_Nota & "/" & Year(DataEmissione.Text)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza


                ' A positive amount goes on the withdrawal side and a negative one is negated onto
                ' the deposit side. IdValuta 1001 fills the euro fields, and any other value fills
                ' the importo fields. Zero matches neither branch, so none of the four fields is
                ' set here.
                If rrcd0.Fields("eurodepositi").Value > 0 Then
                    If rrcd0.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value

                    Else
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                Else
                    If rrcd0.Fields("eurodepositi").Value < 0 Then
                        If rrcd0.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = 0
                            rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value * -1
                            rrcd4.Fields("europrelievi").Value = 0
                        Else
                            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value * -1
                            rrcd4.Fields("importoprelievi").Value = 0
                            rrcd4.Fields("eurodepositi").Value = 0
                            rrcd4.Fields("europrelievi").Value = 0
                        End If

                    End If
                End If


                ' The group and project come from the counterpart account through Conto_Collegato
                ' and Progetto_Collegato. The rendiconto project is Id_Progetto, and
                ' idprogettoadmin is 0 on this side.
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idcontocp").Value
                rrcd4.Fields("idprogettoadmin").Value = 0
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                rrcd4.Fields("DataReport").Value = DCInterim.Text
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idsede").Value = Sede_Passaggio
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza
                rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' For IdValuta 1001 the importo fields copy the euro fields. A line of 150 thus
                ' ends as europrelievi 150 and importoprelievi 150 here, and as eurodepositi 150
                ' and importodepositi 150 on the second posting.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                '----------------------------------------------------------------------

                rrcd4.Update()

                ' Second posting, on the line's own account, mirroring the first: a positive
                ' amount goes to deposits and a negative one, negated, to withdrawals. It keeps
                ' the line's idprogettoadmin.
                rrcd4.AddNew()
                rrcd4.Fields("dataTransazione").Value = DataEmissione.Text
                rrcd4.Fields("Description").Value = Mid(Trim("" & rrcd0.Fields("descrizione").Value), 1, 60)
                rrcd4.Fields("Ref_Nr").Value = "Nota debito " & Id_Nota & "/" & Year(DataEmissione.Text)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza


                If rrcd0.Fields("eurodepositi").Value > 0 Then
                    If rrcd0.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                        rrcd4.Fields("europrelievi").Value = 0
                    Else
                        rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                Else
                    If rrcd0.Fields("eurodepositi").Value < 0 Then
                        If rrcd0.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = 0
                            rrcd4.Fields("eurodepositi").Value = 0
                            rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value * -1
                        Else
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value * -1
                            rrcd4.Fields("eurodepositi").Value = 0
                            rrcd4.Fields("europrelievi").Value = 0
                        End If

                    End If
                End If


                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                rrcd4.Fields("DataReport").Value = DCInterim.Text
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idsede").Value = Sede_Passaggio
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeCompetenza
                rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Update()

SaltoNota:
                ' Keeps PP at or below Maximum. With Passi 25, PP runs 25, 50, 75, 100; a fifth
                ' step would test 124.9999 < 100, fail, and stay at 100. The 0.0001 margin lets
                ' the last step through when the division leaves a remainder.
                If (Passi + PP - 0.0001) < ProgressBar1.Maximum Then
                    PP = Passi + PP
                End If

                ProgressBar1.Value = PP

                rrcd0.MoveNext()
            Loop

            'stampa vista
            sql = "select TOP 100 PERCENT"
            ' The view selects lines by the IDNota and DataNotaDebito just written, sorted by
            ' IDConto. TOP 100 PERCENT is there so that SQL Server accepts ORDER BY inside a view
            ' definition.
            sql = sql & vbCrLf & "  NoteDiDebito.IDNota, "
            sql = sql & vbCrLf & "  NoteDiDebito.IDConto, "
            sql = sql & vbCrLf & "  NoteDiDebito.IDContoCp, "
            sql = sql & vbCrLf & "  NoteDiDebito.DataTransazione,"
            sql = sql & vbCrLf & "  NoteDiDebito.NumeroTransazione,"
            sql = sql & vbCrLf & "  NoteDiDebito.IDSede, "
            sql = sql & vbCrLf & "  NoteDiDebito.QuotaForfait,"
            sql = sql & vbCrLf & "  NoteDiDebito.EuroImponibile,"
            sql = sql & vbCrLf & "  NoteDiDebito.EuroDepositi,"
            sql = sql & vbCrLf & "  NoteDiDebito.Descrizione,"
            sql = sql & vbCrLf & "  NoteDiDebito.Seleziona,"
            sql = sql & vbCrLf & "  NoteDiDebito.IdValuta, "
            sql = sql & vbCrLf & "  NoteDiDebito.DataNotaDebito,"
            sql = sql & vbCrLf & "  NoteDiDebito.IdNumeroTransazioneRegistrato, "
            sql = sql & vbCrLf & "  NoteDiDebito.IdSedeRegistrato,"
            sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber, "
            sql = sql & vbCrLf & "  conti.idprogetto,notedidebito.idprogettoadmin "
            sql = sql & vbCrLf & "  from "
            sql = sql & vbCrLf & "  NoteDiDebito "
            sql = sql & vbCrLf & "  inner join conti "
            sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  Idnota=" & Id_Nota

            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  DataNotaDebito = " & StringaData(CDate(DataEmissione.Text))


            sql = sql & vbCrLf & "  order by "
            sql = sql & vbCrLf & "  NoteDiDebito.IDConto"

            On Error Resume Next
            ' Errors from the drop are ignored, so the run continues when the view does not exist
            ' yet. The view is then recreated and RefreshLinks is called.
            Call EseguiSqlComm("drop view NotaDebitoDef ")

            On Error Resume Next
            Call EseguiSqlComm("create view [NotaDebitoDef] as (" & sql & ")")

            Call RefreshLinks()

Chiusura:
            ' Close_rrcd runs before leaving, as it also does on the empty path above.
            Call Close_rrcd()
            Exit Sub
            Resume Chiusura
        End If
        Exit Sub
    End Sub
    Private Sub NoteDebitoProgettoCorreggi_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Back_Form runs when the form closes. Its errors are ignored.
        Call Back_Form()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the header of page Pagina to the MyXl sheet, with every row offset by righe_pagina ×
    ''' Pagina. For example, with righe_pagina 60 and Pagina 1, the company name goes to row 62 and
    ''' the label "Pag. 2" to row 118, column 3.
    ''' </summary>
    Private Sub Intestazione()

        'intestazione
        rrcd20.Open("select * from datiazienda order by id", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd20.EOF Then
            Rig = 58 + (righe_pagina * Pagina)
            Col = 3
            MyXl.Application.Cells(Rig, Col).Value = "Pag. " & Pagina + 1
            Rig = 2 + (righe_pagina * Pagina)
            Col = 2
            MyXl.Application.Cells(Rig, Col).Value = rrcd20.Fields("nome").Value
            Rig = 3 + (righe_pagina * Pagina)
            Col = 2
            MyXl.Application.Cells(Rig, Col).Value = rrcd20.Fields("Via").Value
            Rig = 4 + (righe_pagina * Pagina)
            Col = 2
            MyXl.Application.Cells(Rig, Col).Value = rrcd20.Fields("cap").Value & " - " & rrcd20.Fields("città").Value
            Rig = 8 + (righe_pagina * Pagina)
            Col = 2
            MyXl.Application.Cells(Rig, Col).Value = rrcd20.Fields("città").Value & ", " & DataEmissione.Text
            Rig = 5 + (righe_pagina * Pagina)
            Col = 2
            MyXl.Application.Cells(Rig, Col).Value = "C.F." & rrcd20.Fields("Codicefiscale").Value
        End If
        rrcd20.Close()
        ' The project's short title goes to header row 10. Its number goes to row 11, with
        ' underscores turned into slashes.
        rrcd20.Open("select * from progetti where id = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Rig = 10 + (righe_pagina * Pagina)
        Col = 2
        MyXl.Application.Cells(Rig, Col).Value = rrcd20.Fields("titolobreve").Value
        Rig = 11 + (righe_pagina * Pagina)
        Col = 2
        Stringa = Replace(rrcd20.Fields("number").Value, "_", "/")
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        rrcd20.Close()

        Rig = 9 + (righe_pagina * Pagina)
        Col = 3
        ' The note number, Id_Nota followed by the issue year, goes to header row 9, column 3.
        Stringa = Id_Nota & "/" & Year(DataEmissione.Text)
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        'stampa righe caricate
        Rig = prima_riga_articolo + (righe_pagina * Pagina)
        Col = 3
        m = righe_pagina * Pagina
        N = 0

        Exit Sub
    End Sub
    Private Sub CorpoNota()
        If N > max_rig Then
            N = 0
            Pagina = Pagina + 1
            m = righe_pagina * Pagina
            Call Intestazione()
        End If
        ' The account code is looked up separately for each line from conti.
        sql = " select contoreport,nomeconto from conti where idconto = " & rrcd0.Fields("idconto").Value
        rrcd21.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When the quota passes IsNt, the text becomes code - description followed by "q% su" and
        ' the taxable base. For example, quota 7 on 1000 shows 7.00% su 1,000.00, with separators
        ' depending on culture.
        If IsNt(rrcd0.Fields("quotaForfait").Value) = False Then
            MyXl.Application.Cells(m + N + prima_riga_articolo, 1).Value = rrcd21.Fields("ContoReport").Value & " - " & rrcd0.Fields("descrizione").Value & " " & FormatNumber(rrcd0.Fields("quotaForfait").Value, 2) & "% su " & FormatNumber(rrcd0.Fields("EuroImponibile").Value, 2)


        Else
            MyXl.Application.Cells(m + N + prima_riga_articolo, 1).Value = rrcd21.Fields("ContoReport").Value & " - " & rrcd0.Fields("descrizione").Value

        End If
        MyXl.Application.Cells(m + N + prima_riga_articolo, 3).Value = FormatNumber(rrcd0.Fields("eurodepositi").Value, 2)

        ' The amount goes to column 3 and is added to the running total.
        C_TotaleImponibile = C_TotaleImponibile + rrcd0.Fields("eurodepositi").Value

        N = N + 1
        rrcd21.Close()
        ' For example, m 0, prima_riga_articolo 15 and N 1 after the first line give UltimaRig 16.
        UltimaRig = m + N + prima_riga_articolo

    End Sub
    Private Sub ImponibileForfait_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImponibileForfait.Enter
        ' Selects the whole text on entry so typing replaces it.
        With ImponibileForfait
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub ImponibileForfait_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImponibileForfait.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab passes the text through ControllaVirgola and shows it with two decimals,
        ' while empty input becomes "0,00". Focus moves to ImportoForfait, whose Enter handler
        ' recomputes the amount.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(Me.ImponibileForfait.Text) = False Then
                ImportoConVirgola = Me.ImponibileForfait.Text
                Call ControllaVirgola(ImportoConVirgola)
                Me.ImponibileForfait.Text = FormatNumber(ImportoConVirgola, 2)
            Else

                Me.ImponibileForfait.Text = "0,00"
            End If
            Me.ImportoForfait.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ImportoForfait_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImportoForfait.Enter
        If IsNt(Me.quotaForfait.Text) = False Then
            ' Recomputes the amount as taxable base × quota / 100, rounded to two decimals,
            ' whenever IsNt does not flag the quota text. For example, 1000 and 7 give 70, shown
            ' with two decimals. Any value typed earlier is replaced each time the field is
            ' entered.
            Me.ImportoForfait.Text = ((CDbl(Me.ImponibileForfait.Text) + 0) * (CDbl(Me.quotaForfait.Text) + 0)) / 100
            Me.ImportoForfait.Text = FormatNumber(Math.Round(CDbl(Me.ImportoForfait.Text) + 0, 2), 2)

        End If
        With ImportoForfait
            .Select(0, Len(.Text))
        End With


    End Sub

    Private Sub ImportoForfait_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoForfait.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab normalises the amount in the same way and moves to Ref_Nr. Empty input
        ' becomes "0,00".
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(Me.ImportoForfait.Text) = False Then
                ImportoConVirgola = Me.ImportoForfait.Text
                Call ControllaVirgola(ImportoConVirgola)
                Me.ImportoForfait.Text = FormatNumber(ImportoConVirgola, 2)


            Else
                Me.ImportoForfait.Text = "0,00"
            End If
            Me.Ref_Nr.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub QuotaForfait_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles quotaForfait.Enter
        With quotaForfait
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub QuotaForfait_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles quotaForfait.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab normalises the quota. A value above 100 is reset, so 120 becomes "0,00".
        ' Focus then moves to the taxable base.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNt(Me.quotaForfait.Text) = False Then
                ImportoConVirgola = Me.quotaForfait.Text
                Call ControllaVirgola(ImportoConVirgola)
                Me.quotaForfait.Text = FormatNumber(ImportoConVirgola, 2)
                If CDbl(Me.quotaForfait.Text) > 100 Then
                    Me.quotaForfait.Text = "0,00"
                End If
            Else

                Me.quotaForfait.Text = "0,00"
            End If
            Me.ImponibileForfait.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub Ref_Nr_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Ref_Nr.Enter
        With Ref_Nr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Ref_Nr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        On Error Resume Next
        ' Enter or Tab on the description is the last step of the entry chain and saves the line.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Call Salvataggio()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the edit fields back to line Id_Riga through an updatable rrcd0. idconto is replaced
    ''' only when IsNt does not flag C_Conto. Field errors are ignored, so one failing value does
    ''' not stop the others. Afterwards the fields are cleared and the grids reloaded.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(Id_Riga) = True Then
            Exit Sub
        End If
        sql = "Select * from NoteDiDebito where idautonumber = " & Id_Riga
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            On Error Resume Next
            With rrcd0
                If IsNt(C_Conto) = False Then
                    .Fields("idconto").Value = C_Conto
                End If
                .Fields("descrizione").Value = Me.Ref_Nr.Text
                ' FormatNumber yields text rounded to two decimals, which the recordset field
                ' converts on assignment.
                .Fields("quotaForfait").Value = FormatNumber(Me.quotaForfait.Text, 2)
                .Fields("EuroImponibile").Value = FormatNumber(Me.ImponibileForfait.Text, 2)
                .Fields("eurodepositi").Value = FormatNumber(Me.ImportoForfait.Text, 2)
                .Update()
            End With
        End If
        rrcd0.Close()
        ' Resetting Id_Riga and C_Conto ends the edit, so the next save or delete works only on a
        ' line chosen with a new double-click.
        Id_Riga = 0
        Me.DCBItem.Text = ""
        C_Conto = 0
        Me.Ref_Nr.Text = ""
        Me.quotaForfait.Text = "0,00"
        Me.ImponibileForfait.Text = "0,00"
        Me.ImportoForfait.Text = "0,00"
        Call Riesegui()

        On Error Resume Next
        Exit Sub
        MsgBox(Err.Description)

        Resume Next

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim DgvScrollingPosition As Integer
        Dim Dgv1 As String
        Dim DgvColumnIndex As Integer = 0
        Dim Emetti_xx As String
        Dim Emetti_Fattura As String

        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        ' F12 puts every row of DataGrid1, and rows created later, back to height 19. No other key
        ' is handled.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
    End Sub


    Private Sub TraduciFormNoteDebitoProgettoCorreggi()
        On Error Resume Next

        ' Sets label texts for Id_LinguaClient EN, ES, PO or FR. Any other code gets the Italian
        ' texts under Case Else. Errors are ignored.
        Select Case Id_LinguaClient
            Case "EN"

                Me.Clabel.Text = "Quote - Forfait"
                Me.Label1.Text = "Reporting Periods (Report Date)"
                Me.Label10.Text = "Budget Item"

                Me.Label12.Text = "Description"
                Me.Label2.Text = "Until date:"
                Me.Label21.Text = "Debit notes Project"
                Me.Label28.Text = "Donor"
                Me.Label3.Text = "Date of Issue"
                Me.Label4.Text = "Ratable Forfait"
                Me.Label5.Text = "Amount Forfait"
                Me.Label6.Text = "Note Nr."
            Case "ES"
                Me.Clabel.Text = "% - Forfait"
                Me.Label1.Text = "Períodos de Informe (fecha del informe)"
                Me.Label10.Text = "Itens de orçamento"
                Me.Label12.Text = "Descripción"
                Me.Label2.Text = "Hasta fecha:"
                Me.Label21.Text = "Notas Débito Proyecto"
                Me.Label28.Text = "Donante"
                Me.Label3.Text = "Fecha de Emisión"
                Me.Label4.Text = "Forfait ratable"
                Me.Label5.Text = "Monto Forfait"
                Me.Label6.Text = "Nr. Nota"
            Case "PO"
                Me.Clabel.Text = "Forfait"
                Me.Label1.Text = "Períodos de relatório (dados del rel.)"
                Me.Label10.Text = "Artículos presupuestarios"
                Me.Label12.Text = "Descrição"
                Me.Label2.Text = "Até à data:"
                Me.Label21.Text = "Notas DDebito Projeto"
                Me.Label28.Text = "Doador"
                Me.Label3.Text = "Data de emissão"
                Me.Label4.Text = "Pacote Tributável"
                Me.Label5.Text = "Montante Package"
                Me.Label6.Text = "Nr. Nota"
            Case "FR"
                Me.Clabel.Text = "Forfait"
                Me.Label1.Text = "Périodes de rapport (date)"
                Me.Label10.Text = "Postes budgétaires"
                Me.Label12.Text = "Description"
                Me.Label2.Text = "Jusqu'à la date:"
                Me.Label21.Text = "Dette Notes Projet"
                Me.Label28.Text = "Donateur"
                Me.Label3.Text = "Date de publication"
                Me.Label4.Text = "Forfait imposable"
                Me.Label5.Text = "Montant package"
                Me.Label6.Text = "Nr. Remarque"

            Case Else
                Me.Clabel.Text = "Quota Forfait"
                Me.Label1.Text = "Periodi Rendicontazione (Data Report)"
                Me.Label10.Text = "Budget Item"
                Me.Label12.Text = "Descrizione"
                Me.Label2.Text = "Sino alla data:"
                Me.Label21.Text = "Note Debito Progetto"
                Me.Label28.Text = "Donor"
                Me.Label3.Text = "Data emissione"
                Me.Label4.Text = "Imponibile Forfait"
                Me.Label5.Text = "Importo Forfait"
                Me.Label6.Text = "Nr. Nota"

        End Select

    End Sub
End Class
