' Lists debit-note lines that are not yet on a note (IDNota empty or zero) within a chosen date
' range, lets the user flag lines and edit their descriptions, and then issues notes for the
' flagged lines. Typing the start and end dates and pressing Enter reaches Riesegui, which guards
' and calls Ridimensiona to reload the grid. Command2_Click groups flagged lines by project and
' calls MemorizzaContabilità once per project. That call posts a pair of opposite entries in
' partitadoppia for each line and stamps the line with its note number. Form-level fields carry
' state between these steps: C_Progetto, DateControllo, the NrTr/NrNd ranges and the saved grid
' position. The Shown handler backfills the group and project columns that MemorizzaContabilità
' copies into the postings.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Data.SqlClient
Imports ADODB
Friend Class NoteDebitoTutte
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rebuilt on every Ridimensiona call and bound to DataGrid1 through a BindingSource, so the
    ''' grid always shows the latest query result.
    ''' </summary>
    Public WithEvents NoteDebito As DataTable = New DataTable
    Dim Valore_Data As String
    ''' <summary>
    ''' Keeps the SQL text of the most recent grid load.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim Command As SqlCommand = New SqlCommand
    ''' <summary>
    ''' First visible row index and current row index. The grid events capture them, and the end of
    ''' Ridimensiona restores them so a reload keeps the user's place.
    ''' </summary>
    Dim PosStart2, PosDgv2 As Double
    Dim Risultato_Data As Boolean
    Dim Stampa As Boolean
    Dim C_Progetto As Double
    ''' <summary>
    ''' First and last transaction number (NrTr) and first and last note number (NrNd) of one issue
    ''' run. Command2_Click resets them to zero, and MemorizzaContabilità fills the start values
    ''' only while IsNt still reports them empty, so the first project sets the start and later
    ''' projects move only the end.
    ''' </summary>
    Dim NrTr1, NrTr2, NrNd1, NrNd2 As Double
    Dim Inizio, PrimaVolta As Integer
    ''' <summary>
    ''' Passi is the progress-bar increment per posted line and PP is the value accumulated so far;
    ''' both are recomputed for each project.
    ''' </summary>
    Dim Passi, PP As Double
    Dim DateControllo As Date
    Dim DataNota As String
    Dim DataComodo As Date
    Dim Id_Riga As Integer
    ''' <summary>
    ''' Filled by Raggruppa_Date with the ids of the rows whose date it rewrites.
    ''' </summary>
    Dim NumeroAutonumber() As Integer
    Dim NrNota As Double
    Dim iii As Double
    ''' <summary>
    ''' Running sum of eurodepositi over every processed line; MemorizzaContabilità adds to it and
    ''' nothing in this class sets it back.
    ''' </summary>
    Dim C_TotaleImponibile As Decimal
    Dim Pagina As Double
    Dim max_rig, righe_pagina, prima_riga_articolo As Double

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")


    ''' <summary>
    ''' Exits unless both range dates are filled. It then selects unissued lines whose transaction
    ''' date is in the inclusive range, joining conti twice (account and counter-account) and
    ''' progetti, sorted by project short title and account name. The result is bound to the grid
    ''' and the columns are laid out by position. Because of that, the column order in the SELECT
    ''' must stay in step with the indexes used below.
    ''' </summary>
    Private Sub Ridimensiona()
        If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
        If IsNothing.IsNt(DataFine.Text) Then Exit Sub
        ' Any failure from here on (bad date text, a missing column index) skips only the failing
        ' statement and the method carries on.
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber,"
        sql = sql & vbCrLf & "  progetti.titolobreve,"
        sql = sql & vbCrLf & "  IDNota,"
        ' Cast to bit so the grid renders Seleziona as a checkbox column; DataGrid1_CellMouseClick
        ' finds this column by its name.
        sql = sql & vbCrLf & "  Cast((NoteDiDebito.Seleziona) as bit) as Seleziona,"
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
        sql = sql & vbCrLf & "  conti.nomeconto,"
        sql = sql & vbCrLf & "  NoteDiDebito.IDContocp,"
        sql = sql & vbCrLf & "  conti1.nomeconto as NomeContoCp,"
        sql = sql & vbCrLf & "  DataTransazione,"
        sql = sql & vbCrLf & "  QuotaForfait,"
        sql = sql & vbCrLf & "  EuroImponibile,"
        sql = sql & vbCrLf & "  EuroDepositi,"
        sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
        sql = sql & vbCrLf & "  conti.idprogetto "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & "  inner join progetti "
        sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
        sql = sql & vbCrLf & "  inner join conti as conti1 "
        sql = sql & vbCrLf & "  on conti1.idconto = notedidebito.idcontocp "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
        sql = sql & vbCrLf & "  and "
        ' The two text boxes are converted with CDate and passed through StringaData to form the
        ' SQL date literals; BETWEEN includes both end days.
        sql = sql & vbCrLf & "  DataTransazione between  " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & "  order by "
        sql = sql & vbCrLf & "  progetti.titolobreve,"
        sql = sql & vbCrLf & "  conti.nomeconto"

        ' Opens the shared cs connection used by Command; Cs_close further down releases both once
        ' the reader has been consumed by Load.
        Apri_Cs()
        NoteDebito = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        NoteDebito.Clear()
        NoteDebito.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim DataView1 As BindingSource = New BindingSource(NoteDebito, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = DataView1
        If DataGrid1.DataSource IsNot Nothing Then
            For Each Colonna As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each existing header cell in an auto-filter header, which gives every
                ' column a filter drop-down over the bound data.
                Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
                Colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        ' Editing is switched off after binding. Checkbox changes are written straight to the
        ' database by CellMouseClick and by the Ctrl key shortcuts, and then reloaded, rather than
        ' edited in the grid.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next

        ' Indexes follow the SELECT list: 0 idAutoNumber, 4 IDConto, 6 IDContocp and 13 idprogetto
        ' are hidden; 2 is IDNota and 3 is the Seleziona checkbox.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 200
        DataGrid1.Columns(2).Width = 80
        DataGrid1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(3).Width = 60
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 150
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(7).Width = 150
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120
        DataGrid1.Columns(12).Width = 400
        DataGrid1.Columns(13).Visible = False

        DataGrid1.Columns(1).HeaderText = "Progetto"
        DataGrid1.Columns(2).HeaderText = "N.Nota"
        DataGrid1.Columns(3).HeaderText = "Emetti"
        DataGrid1.Columns(5).HeaderText = "Budget Item "
        DataGrid1.Columns(7).HeaderText = "Budget Item " & vbCrLf & " C/partita"
        DataGrid1.Columns(8).HeaderText = "Data Nota "
        DataGrid1.Columns(9).HeaderText = " Quota" & vbCrLf & "forfait"
        DataGrid1.Columns(10).HeaderText = "Imponibile" & vbCrLf & "forfait"
        DataGrid1.Columns(11).HeaderText = "Importo"
        DataGrid1.Columns(12).HeaderText = "Descrizione "
        ' Columns 9 to 11 are QuotaForfait, EuroImponibile and EuroDepositi. Each gets grouped
        ' digits and two decimals, so 1234.5 displays as 1,234.50 under a culture that groups with
        ' commas.
        For i = 9 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        DataGrid1.Columns(0).Width = 120
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        For i = 2 To 2
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next i
        ' Applies the translated header texts, which may override the Italian captions set just
        ' above.
        TraduciFormDataGrid_NoteDebitoTutte()
        On Error Resume Next
        ' Restores the scroll position and selection saved by the grid events. If the reloaded
        ' table has fewer rows, the out-of-range assignments fail silently under On Error Resume
        ' Next.
        If Not IsNothing.IsNt(PosDgv2) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart2)
            DataGrid1.Rows.Item(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv2).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Issues debit notes for all flagged lines in the range. It asks for confirmation, checks the
    ''' three dates and rejects an emission date refused by ControllaDataNotaDebito. It then runs
    ''' MemorizzaContabilità for each project that has flagged unissued lines, updates the series
    ''' with the transaction range, and optionally prints the notes just created.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim RetValue As MsgBoxResult
        RetValue = MsgBox(S_Salvo, MsgBoxStyle.YesNo)
        If RetValue = MsgBoxResult.No Then Exit Sub
        ' Each failed check only raises the Errore flag and returns, with no message.
        If Not IsDate(DataEmissione.Text) Then
            Errore = True
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            Errore = True
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Then
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(DataFine.Text) Then
            Errore = True
            Exit Sub
        End If

        DateControllo = CDate(DataEmissione.Text)

        ' A True result means the date is refused; the box is reset to the value
        ' LeggiDataNotadebito returns for that date.
        If ControllaDataNotaDebito(DateControllo) Then
            MsgBox(S_WrongDate(), vbExclamation)
            DataEmissione.Text = LeggiDataNotadebito(DateControllo)
            Errore = True
            Exit Sub
        End If

        sql = "Select "
        sql = sql & vbCrLf & " Progetti.id, progetti.TitoloBreve"
        sql = sql & vbCrLf & " FROM         NoteDiDebito "
        sql = sql & vbCrLf & " INNER JOIN conti ON NoteDiDebito.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " INNER JOIN progetti ON conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (NoteDiDebito.IDNota IS NULL OR NoteDiDebito.IDNota = 0) "
        ' Only lines whose Seleziona is non-zero count. GROUP BY yields one row per project, so
        ' MemorizzaContabilità runs once per project and each project gets its own note number.
        sql = sql & vbCrLf & "  and NOT (NoteDiDebito.Seleziona = 0 or NoteDiDebito.Seleziona is null)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  DataTransazione between  " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " GROUP BY Progetti.id, progetti.TitoloBreve"
        sql = sql & vbCrLf & " order BY progetti.TitoloBreve"
        ' Zeroed so that the first MemorizzaContabilità call of this run sets the start of each
        ' range.
        NrTr1 = 0
        NrTr2 = 0
        NrNd1 = 0
        NrNd2 = 0
        With rrcd20
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                ' C_Progetto is the shared input read by MemorizzaContabilità for its filter, its
                ' site lookup and the idprogettorendiconto of each posting.
                C_Progetto = rrcd20.Fields("id").Value
                MemorizzaContabilità()
                .MoveNext()
            Loop
            .Close()
        End With
        ' Passes the first and last transaction numbers produced by this run, together with the
        ' current site.
        P_AggiornaLocoSerie(NrTr1, NrTr2, Id_SedeGlobale)
        ' These globals hold the prompt in each language; S_Ask picks one by the client language.
        ITA = "Vuoi anche la stampa"
        ENG = "Wish you print?"
        ESP = "Te gustaría imprimir?"
        POR = "Desejo que você imprimir?"
        FRA = "Vous aimeriez imprimer?"
        RetValue = MsgBox(S_Ask(), MsgBoxStyle.YesNo)
        If RetValue = MsgBoxResult.Yes Then
            Stampa = True
        Else
            Stampa = False
        End If
        ' Selects the notes created in this run: IDNota between the first and last note number and
        ' DataNotaDebito equal to the emission date. These are the rows the print view exposes.
        sql = "select TOP 100 PERCENT"
        sql = sql & vbCrLf & "  NoteDiDebito.IDNota, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDContoCp, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDGruppo, "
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
        sql = sql & vbCrLf & "  conti.idprogetto "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & "  where "
        ' When no project set a start note number, the last NrNota is used as the start.
        If IsNothing.IsNt(NrNd1) Then
            NrNd1 = NrNota
        End If
        NrTr2 = NrNota
        sql = sql & vbCrLf & "  (IDNota Between " & NrNd1 & " AND " & NrNd2 & ")"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  DataNotaDebito = " & StringaData(CDate(DataEmissione.Text))
        sql = sql & vbCrLf & "  order by "
        sql = sql & vbCrLf & "  NoteDiDebito.IDNota"
        On Error Resume Next
        ' The view is dropped on every run and recreated only when printing was chosen. An error
        ' from the drop, such as the view not existing, is ignored.
        EseguiSqlComm("drop view NotaDebitoDef ")
        If Not Stampa Then Exit Sub
        EseguiSqlComm("create view [NotaDebitoDef] as (" & sql & ")")
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The report reads the NotaDebitoTutte data through the NotaDebitoDef view just created.
        AccessReport(Percorso_db, "NotaDebitoDef", 2)
        Cursor = System.Windows.Forms.Cursors.Default
        ' Reloads the grid so newly issued lines, which now carry an IDNota, disappear. This is
        ' reached only on the printing path, because the other path returns above.
        Riesegui()
    End Sub

    ''' <summary>
    ''' Releases the shared recordsets through Close_rrcd before closing the form.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Close_rrcd()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves every unissued line of project C_Progetto dated on or before the end date onto the end
    ''' date itself. DataComodo is the day after DataFine; DateSerial rolls day 31+1 of a 31-day
    ''' month into day 1 of the next month, so the strict "&lt;" covers the whole last day.
    ''' </summary>
    Private Sub Raggruppa_Date()
        Dim k As Integer
        DataComodo = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
        sql = "select NoteDiDebito.idautonumber  "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  inner join conti "
        sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
        sql = sql & vbCrLf & "  inner join progetti "
        sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  conti.idprogetto =" & C_Progetto
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  DataTransazione < " & StringaData(DataComodo)
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            ' MoveLast before reading RecordCount makes the keyset cursor report the full count,
            ' which sizes the zero-based id array exactly.
            rrcd1.MoveLast()
            ReDim NumeroAutonumber(rrcd1.RecordCount - 1)
            rrcd1.MoveFirst()
            i = 0
            Do While Not rrcd1.EOF
                NumeroAutonumber(i) = rrcd1.Fields("IdAutonumber").Value
                i = i + 1
                rrcd1.MoveNext()
            Loop
            For k = 0 To i - 1
                If Not IsNothing.IsNt(NumeroAutonumber(k)) Then
                    ' The new date is written as the quoted string form of CDate, which depends on
                    ' the current culture, whereas the other queries in this class use
                    ' StringaData.
                    sql = "update  NoteDiDebito set DataTransazione = '" & CDate(DataFine.Text) & "'" & " where idautonumber = " & NumeroAutonumber(k)

                    ' From here a failing update shows its message and Resume Next continues with
                    ' the next id.
                    On Error GoTo Errore
                    EseguiSqlComm(sql)
                End If
            Next
        End If
        rrcd1.Close()
        ' Keeps the normal path from falling into the error handler below.
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills an empty box with the date from LeggiDataNotaDebito and selects all the text. Command2
    ''' is disabled on every entry, so issuing always needs a date confirmed again by the KeyPress
    ''' handler below.
    ''' </summary>
    Private Sub DataEmissione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataEmissione.Enter
        If IsNothing.IsNt(DataEmissione.Text) Then DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
        Command2.Enabled = False
        With DataEmissione
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataEmissione_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataEmissione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) and Tab (9) confirm the date; all other keys pass through untouched.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            Command2.Enabled = False
            If IsNothing.IsNt(DataEmissione.Text) Then Exit Sub
            DataNota = DataEmissione.Text
            ' Text that is already a date skips FormatData only. The date checks run on every
            ' confirmed date, and Command2_Click still repeats ControllaDataNotaDebito.
            Valore_Data = DataNota
            If Not IsDate(DataNota) Then
                ' FormatData rewrites Valore_Data in place and reports in Risultato_Data whether
                ' it produced a valid date.
                FormatData(Valore_Data, Risultato_Data)
                If Not Risultato_Data Or Not IsDate(Valore_Data) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DataEmissione.Focus()
                    Exit Sub
                End If
            End If
            ' With Option Strict Off the string converts implicitly to Date; the checks above
            ' ensure it parses.
            DateControllo = Valore_Data


            ' The same date is passed as both bounds, together with the current C_Progetto; a
            ' False result refuses the date.
            If Not ControllaDate(DateControllo, DateControllo, C_Progetto, 0) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DataEmissione.Focus()
                Exit Sub
            End If
            If ControllaDataNotaDebito(DateControllo) Then
                MsgBox(S_WrongDate(), vbExclamation)
                DataEmissione.Text = LeggiDataNotaDebito(DateControllo)
                Exit Sub
            End If

            ' Command2 becomes usable only when every check has passed, and focus moves to it so a
            ' second Enter can issue.
            DataEmissione.Text = Valore_Data
            Command2.Enabled = True
            Command2.Focus()
        End If
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter, normalises the end date through Formatta_data into the shared Val_Data. If that
    ''' succeeds, it stores the date and reloads the grid for the new range, then moves on to the
    ''' emission date. The local Risultato_Data shadows the form field of the same name.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Risultato_Data As Boolean
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(DataFine.Text) Then
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, Risultato_Data)
                If Risultato_Data Then
                    DateControllo = Val_Data
                    DataFine.Text = Val_Data
                    Riesegui()
                    DataEmissione.Focus()
                End If
            End If
        End If
        ' KeyAscii is not changed in this handler, so the typed key is passed through unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same normalisation as the end-date handler but with no reload; focus moves to DataFine,
    ''' where Enter triggers the reload.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Risultato_Data As Boolean
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(DataInizio.Text) Then
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, Risultato_Data)
                If Risultato_Data Then
                    DateControllo = Val_Data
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
    ''' Both boxes must parse as dates, since Ridimensiona applies CDate to them while its errors
    ''' are suppressed.
    ''' </summary>
    Private Sub Riesegui()
        If Not IsDate(DataInizio.Text) Then Exit Sub
        If Not IsDate(DataFine.Text) Then Exit Sub
        Ridimensiona()
    End Sub

    Private Sub NoteDebitoTutte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Saves the grid position and the id of the current line, and copies the line's description
    ''' into Ref_Nr for editing. Ref_Nr_KeyPress later writes the edited text back to the row held
    ''' in Id_Riga.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart2 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid1.CurrentRow.Index
        Id_Riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        Ref_Nr.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("descrizione").Value
        Ref_Nr.Focus()
    End Sub

    ''' <summary>
    ''' F12 resets every row to the 19-pixel template height. Ctrl+S toggles the flag of the current
    ''' line, and Ctrl+Z and Ctrl+X set or clear it. Each shortcut reloads the grid afterwards.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart2 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
            On Error Resume Next
            If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
            PosStart2 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv2 = DataGrid1.CurrentRow.Index
            If eventArgs.Control And eventArgs.KeyCode = Keys.S Then
                ' An empty flag becomes 1 and any other value becomes 0, so repeated Ctrl+S
                ' alternates the line in and out of the next issue.
                If IsNothing.IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("Seleziona").Value) Then
                    sql = "update NoteDiDebito set Seleziona = 1 where  idautonumber=" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
                Else
                    sql = "update NoteDiDebito set Seleziona=0 where  idautonumber=" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
                End If
                EseguiSqlComm(sql)
                Riesegui()
            End If

            If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                ' The UPDATE has no WHERE clause, so it flags every row of NoteDiDebito, including
                ' rows outside the shown range and rows already on a note.
                sql = "update NoteDiDebito set Seleziona = 1"
                EseguiSqlComm(sql)
                Riesegui()
            End If

            If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                ' Likewise clears the flag on every row of the table.
                sql = "update NoteDiDebito set Seleziona = 0"
                EseguiSqlComm(sql)
                Riesegui()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to clicks in the Seleziona column. ControllaCheckCell supplies the value to
    ''' store, which is written for the current row's idAutoNumber before the grid is reloaded. The
    ''' row comes from CurrentRow, not from the clicked row index.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        Dim nomecella As String
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        nomecella = DataGrid1.Columns.Item(e.ColumnIndex).Name
        If Not LCase(nomecella) = "seleziona" Then Exit Sub
        Dim Ver As Integer
        Ver = ControllaCheckCell(DataGrid1, e.ColumnIndex)

        PosStart2 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid1.CurrentRow.Index

        sql = "update NoteDiDebito set Seleziona= " & Ver
        sql = sql & vbCrLf & " where  idAutoNumber=" & DataGrid1.Rows.Item(PosDgv2).Cells("idAutoNumber").Value
        cn.Execute(sql)
        On Error Resume Next
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Posts all flagged, unissued lines of project C_Progetto in the date range, in IDConto order.
    ''' It draws one transaction number (iii) and one note number (NrNota) for the whole project.
    ''' Each line with an amount yields two partitadoppia rows, the counter-account side first and
    ''' then the account side. After that every processed line is stamped with the note number,
    ''' issue date, transaction number and site, and its flag is cleared.
    ''' </summary>
    Private Sub MemorizzaContabilità()
        PP = 0
        ' Posting site for every entry of this project, looked up from the project.
        C_SedeCompetenza = Sede_progetto(C_Progetto)
        sql = "select TOP 100 PERCENT"
        sql = sql & vbCrLf & "  NoteDiDebito.IDNota, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDContoCp, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDGruppo, "
        sql = sql & vbCrLf & "  NoteDiDebito.IDGruppoCp, "
        sql = sql & vbCrLf & "  NoteDiDebito.IdProgetto, "
        sql = sql & vbCrLf & "  NoteDiDebito.IdProgettoCp, "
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
        sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber "
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  NoteDiDebito "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  NoteDiDebito.idprogetto =" & C_Progetto
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (IDNota=0 or IDNota is null)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  (NOT NoteDiDebito.Seleziona=0 and NOT NoteDiDebito.Seleziona is null)"
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  DataTransazione between  " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & "  order by "
        sql = sql & vbCrLf & "  NoteDiDebito.IDConto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The idtransazione = 0 filter opens partitadoppia with no matching rows, only as a target
        ' for AddNew.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        rrcd0.MoveLast()
        ' Spreads the bar over the lines: a Maximum of 100 and 8 lines gives 12.5 per line.
        Passi = ProgressBar1.Maximum / rrcd0.RecordCount
        rrcd0.MoveFirst()
        ProgressBar1.Visible = True
        ' iii becomes the transaction number written into both rows of every line of this project.
        AggiornaProgressivoPrimaNotaserie(iii)
        If IsNothing.IsNt(NrTr1) Then NrTr1 = iii
        NrTr2 = iii
        DateControllo = DataEmissione.Text
        ' One note number per project, tied to the emission date; NrNd1/NrNd2 track the span over
        ' all projects of the run.
        AggiornaProgressivoNotaDebito(NrNota, DateControllo)
        If IsNothing.IsNt(NrNd1) Then
            NrNd1 = NrNota
        End If
        NrNd2 = NrNota

        Do While Not rrcd0.EOF

            ' A line with no amount gets no postings but still jumps to the stamping below, so it
            ' is marked with the note number as well.
            If IsNothing.IsNt(rrcd0.Fields("eurodepositi").Value) Then
                GoTo ProssimoMenon
            End If


            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = DataEmissione.Text
            rrcd4.Fields("Description").Value = Mid(Trim("" & rrcd0.Fields("descrizione").Value), 1, 60)
            rrcd4.Fields("Ref_Nr").Value = "Nota debito " & NrNota & "/" & Year(CDate(DataEmissione.Text))
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale


            ' Counter-account row: a positive amount is booked as a withdrawal and a negative one
            ' as a deposit with its sign flipped. Example: 150 in currency 1001 gives
            ' importoprelievi 150 and europrelievi 150; -40 gives importodepositi 40 and
            ' eurodepositi 40. For any other currency the euro columns stay 0. An amount of
            ' exactly 0 matches neither branch.
            If rrcd0.Fields("eurodepositi").Value > 0 Then
                If rrcd0.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                Else
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                End If
            ElseIf rrcd0.Fields("eurodepositi").Value < 0 Then
                If rrcd0.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("europrelievi").Value = 0
                Else
                    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                End If
            End If
            ' This row carries the counter-account, its group and its project, which the Shown
            ' handler backfills from conti.
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idcontocp").Value
            rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppocp").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("DataReport").Value = DataFine.Text
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgettoCp").Value
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto

            ' Error suppression stays active for the rest of the procedure, so a failing field
            ' assignment or update in later iterations is skipped silently.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' For currency 1001 the amount columns mirror the euro columns just set; the values
            ' are identical to those assigned above.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Update()

            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = DataEmissione.Text
            rrcd4.Fields("Description").Value = Mid(Trim("" & rrcd0.Fields("descrizione").Value), 1, 60)
            rrcd4.Fields("Ref_Nr").Value = "Nota debito " & NrNota & "/" & Year(CDate(DataEmissione.Text))
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale

            ' Account row: the mirror image of the first row. A positive amount becomes a deposit
            ' and a negative one a withdrawal, so the two rows of a line balance.
            If rrcd0.Fields("eurodepositi").Value > 0 Then
                If rrcd0.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    rrcd4.Fields("europrelievi").Value = 0
                Else
                    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                End If
            ElseIf rrcd0.Fields("eurodepositi").Value < 0 Then
                If rrcd0.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
                Else
                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("eurodepositi").Value * (-1)
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = 0
                End If
            End If


            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("DataReport").Value = DataFine.Text
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idsedeamm").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Both end up 0 whatever the amounts, because they are multiplied by zero.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Update()


            C_TotaleImponibile = C_TotaleImponibile + rrcd0.Fields("eurodepositi").Value

ProssimoMenon:
            ' PP advances only while it stays below Maximum by more than 0.0001. With 3 lines and
            ' a Maximum of 100 the steps of 33.333… stop at 99.999… and never overflow the bar.
            If Passi + PP - 0.0001 < ProgressBar1.Maximum Then
                PP = Passi + PP
            End If
            ProgressBar1.Value = PP

            Dim ID_TRD As Double
            ' The id is read before MoveNext so the updates below hit the line just processed, not
            ' the next one.
            ID_TRD = rrcd0.Fields("IdAutonumber").Value
            rrcd0.MoveNext()
            sql = "update "
            ' Setting IDNota takes the line out of every "IDNota empty or zero" query. It then
            ' drops out of the grid and cannot be issued twice. The following updates record the
            ' issue date, clear the flag and record the transaction number and site.
            sql = sql & vbCrLf & "  NoteDiDebito set IDNota = " & NrNota
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  idautonumber  =" & ID_TRD
            EseguiSqlComm(sql)


            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set DataNotaDebito = " & StringaData(CDate(DataEmissione.Text))
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  idautonumber  =" & ID_TRD
            EseguiSqlComm(sql)

            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set seleziona = 0"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  idautonumber  =" & ID_TRD
            EseguiSqlComm(sql)

            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set IdNumeroTransazioneRegistrato = " & iii
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  idautonumber  =" & ID_TRD
            EseguiSqlComm(sql)

            sql = "update "
            sql = sql & vbCrLf & "  NoteDiDebito set IdSedeRegistrato = " & Id_SedeGlobale
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  idautonumber  =" & ID_TRD
            EseguiSqlComm(sql)

        Loop
        rrcd4.Close()
        rrcd0.Close()
Errore:
        Exit Sub
        Resume Errore
    End Sub

    Private Sub NoteDebitoTutte_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()

    End Sub

    ''' <summary>
    ''' On Enter or Tab with non-empty text, writes Ref_Nr into Descrizione of the row chosen by the
    ''' last double-click. It then clears the selection and the box and reloads the grid.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
        If IsNothing.IsNt(Ref_Nr.Text) Then Exit Sub
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNothing.IsNt(Id_Riga) Then Exit Sub
            sql = "update NoteDiDebito set Descrizione = ? "
            If Not IsNothing.IsNt(Id_Riga) Then
                sql = sql & " where idautonumber = " & Id_Riga
            End If
            Dim ComandoDescrizione As New ADODB.Command
            ComandoDescrizione.ActiveConnection = cn
            ComandoDescrizione.CommandText = sql
            ' The text goes in as an ADO parameter sized to its length, with a floor of 1, so a
            ' 25-character description gets size 25.
            ComandoDescrizione.Parameters.Append(ComandoDescrizione.CreateParameter("Descrizione", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Ref_Nr.Text)), Ref_Nr.Text))
            ComandoDescrizione.Execute()
            ' Clearing Id_Riga means a later Enter does nothing until another row is
            ' double-clicked.
            Id_Riga = 0
            Ref_Nr.Text = ""
            Riesegui()

        Else

        End If

    End Sub

    ''' <summary>
    ''' Before anything is shown, fills IdGruppo/IdGruppoCp from conti.idgruppocoge and
    ''' IdProgetto/IdProgettoCp from conti.IdProgetto for both the account and the counter-account.
    ''' Each update touches only rows whose lookup is not null. MemorizzaContabilità filters on
    ''' NoteDiDebito.idprogetto and copies these columns into the postings, so it depends on this
    ''' step.
    ''' </summary>
    Private Sub NoteDebitoTutte_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        TraduciFormNoteDebitoTutte()
        PrimaVolta = 0
        Inizio = 0
        On Error Resume Next
        sql = "Update NoteDiDebito Set IdGruppo = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto)"
        sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
        cn.Execute(sql)
        sql = "Update NoteDiDebito Set IdGruppoCp = (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp)"
        sql = sql & vbCrLf & " WHERE NOT  (Select idgruppocoge FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
        cn.Execute(sql)
        sql = "Update NoteDiDebito Set IdProgetto = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto)"
        sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idconto) IS NULL"
        cn.Execute(sql)
        sql = "Update NoteDiDebito Set IdProgettoCp = (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp)"
        sql = sql & vbCrLf & " WHERE NOT  (Select IdProgetto FROM Conti where idconto = NoteDiDebito.idcontocp) IS NULL"
        cn.Execute(sql)

        Cursor = Cursors.Default
        ' Starts the range at the value held in Id_DataEsercizio and puts the cursor there.
        DataInizio.Text = Id_DataEsercizio
        DataInizio.Focus()
    End Sub


    ''' <summary>
    ''' Sets the label captions by the client language code; any code other than EN, ES, PO or FR
    ''' gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormNoteDebitoTutte()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Until Date"
                Label12.Text = "Description"
                Label2.Text = "From Date"
                Label21.Text = "Submit Debit Note"
                Label3.Text = "Date of Issue"

            Case "ES"
                Label1.Text = "A la fecha"
                Label12.Text = "Descripción"
                Label2.Text = "Fecha desde"
                Label21.Text = "Emisión Nota de adeudo"
                Label3.Text = "Fecha de Emisión"


            Case "PO"
                Label1.Text = "A data"
                Label12.Text = "Descrição"
                Label2.Text = "Por Data"
                Label21.Text = "Emissão Notes"
                Label3.Text = "Data de emissão"


            Case "FR"
                Label1.Text = "A la date"
                Label12.Text = "Description"
                Label2.Text = "Par Date"
                Label21.Text = "Emission Remarques dette"
                Label3.Text = "Date de publication"

            Case Else
                Label1.Text = "Alla data"
                Label12.Text = "Descrizione"
                Label2.Text = "Dalla Data"
                Label21.Text = "Emissione Note Debito"
                Label3.Text = "Data emissione"


        End Select
    End Sub

End Class
