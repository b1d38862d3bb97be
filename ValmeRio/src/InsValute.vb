' A Windows form that keeps the currency list of the current branch and, when it closes, rebuilds
' and tidies that branch's exchange-rate periods. A code can be picked in the combo box, typed and
' confirmed with Enter or Tab, or double-clicked in a grid. Salvataggio then writes it to valute
' under branch 1 and to valuteloco under Id_sede, and Ridimensiona reloads both grids. On close,
' Memorizza_Tassi inserts cambi rows covering the gaps between report dates, and AggiornaCambiMP
' merges overlapping periods. Finally each project's branch is copied onto its cambi and
' cambidiretti rows. The recordsets rrcd0, rrcd1, rrcd2, the connections cn and cs, Id_sede and
' the progress counters Passi and Passo_attuale all come from outside the form.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.SqlClient
Friend Class InsValute
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Id of the currency picked in DataGrid1 (hidden column 0). It is reset to 0 each time the
    ''' input is cleared or a save finishes.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Command objects for the two grid queries; Ridimensiona replaces them with fresh commands
    ''' from cs on every reload.
    ''' </summary>
    Dim ComTab1 As SqlCommand = New SqlCommand
    Dim ComTab2 As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Hold the SQL text last used to fill DataGrid1 and DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Clears the input so a new currency code can be typed.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        C_Valuta = 0
        Descrizione.Text = ""
        Descrizione.Focus()
    End Sub
    ''' <summary>
    ''' Closing the form raises FormClosed, which runs the rate rebuild after this cleanup.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        On Error Resume Next

        ' Removes valute rows without an id; any database error is skipped and the form still
        ' closes.
        cn.Execute("Delete from valute where id is null ")


        Me.Close()

    End Sub
    ''' <summary>
    ''' The combo's value member is idStato (set in InsValute_Load), so the selected value is a
    ''' state id. It is turned back into that state's ISO code and saved straight away.
    ''' </summary>
    Private Sub Descrizione_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles Descrizione.SelectionChangeCommitted
        Dim NewProvenienza As Double
        If Descrizione.SelectedValue Is Nothing Then Exit Sub
        NewProvenienza = Descrizione.SelectedValue
        Descrizione.Text = Trim(CaricaValore("stati", "isoValuta", "idstato", NewProvenienza))

        ' An empty lookup result leaves the input as is and saves nothing.
        If IsNt(Descrizione.Text) Then Exit Sub

        Salvataggio()

    End Sub
    Private Sub Descrizione_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Descrizione.KeyUp
        ' Shift is a Boolean here, so comparing it with 0 means F3 pressed without Shift. This
        ' opens the states form and hides this one.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            LoadForm("stati", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Loads the clicked row's id (column 0) and code (column 1) into the input.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count()) Then Exit Sub
        C_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        Descrizione.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(1).Value
        Descrizione.Focus()
    End Sub
    ''' <summary>
    ''' Enter (13) and Tab (9) confirm the typed code. Text containing "euro" in any case, and empty
    ''' text, are not saved.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not LCase(Descrizione.Text) Like "*euro*" And Not IsNt(Descrizione.Text) Then Salvataggio()

        End If
    End Sub
    ''' <summary>
    ''' Translation runs first. The branch city then overwrites the Sede text that translation set.
    ''' </summary>
    Private Sub InsValute_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormInsvalute()
        ' Without a branch, the combo, the branch name and the grids stay empty.
        If IsNt(Id_sede) Then Exit Sub
        TblInput = "delete from valute where descrizione is null"
        EseguiSqlComm(TblInput)
        ' Grouping by isoValuta gives one combo entry per code, even where several states share
        ' it. The entry's value is the highest idstato for that code, so selecting it looks up
        ' that same code again.
        sql = "select max(idstato) as idstato, isoValuta from stati where not isoValuta is null and not isoValuta like 'euro' GROUP BY isoValuta order by isoValuta "

        CaricaCB(Descrizione, sql, "IsoValuta", "idStato")

        On Error Resume Next

        ' Errors here (for example, no matching branch) are skipped so the grids still load.
        Sede.Text = CaricaValore("elencosedi", "città", "idsede", Id_sede)
        On Error Resume Next

        Ridimensiona()
        C_Valuta = 0
    End Sub
    ''' <summary>
    ''' Walks every cambi row, sorted so that the periods of one project and currency sit together
    ''' by start date. It keeps the end of the last kept period in DataFineAggiornata and compares
    ''' each following row of the same group with it. Year-end dates are normalised, and overlaps,
    ''' duplicates, one-day and reversed periods are merged or deleted.
    ''' </summary>
    Private Sub AggiornaCambiMP()

        Dim ValutaCorrente As Integer
        Dim ProgettoCorrente As Double
        Dim DataFineAggiornata As Date
        Dim DataInizioAggiornata As Date


        Me.ProgressBar1.Visible = True
        Close_rrcd()

        TblOutput = "SELECT * FROM cambi where not idValuta is null "
        TblOutput = TblOutput & " ORDER BY idprogetto,idValuta,inizio,fine, tasso desc,tassocalcolato desc"
        rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Me.ProgressBar1.Visible = True
        Passi = 0

        Passo_attuale = 0
        ' The progress step is the bar maximum divided by the row count. For example, a maximum of
        ' 100 and 20 rows gives 5 per row. The cursor goes to the last row before RecordCount is
        ' read, then back to the first.
        If Not rrcd1.EOF Then
            rrcd1.MoveLast()
            Passi = rrcd1.RecordCount
            Passi = ProgressBar1.Maximum / Passi
            rrcd1.MoveFirst()
        End If
        ' A first row with no end date stops the walk at once.
        If IsNt(rrcd1.Fields("Fine").Value) Then GoTo L1
        ' A period ending on 30 December is stretched to 31 December. One starting on 31 December
        ' is moved to 1 January of the next year.
        If Month(rrcd1.Fields("Fine").Value) = 12 And Day(rrcd1.Fields("Fine").Value) = 30 Then
            rrcd1.Fields("Fine").Value = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), 31)
        End If
        If Month(rrcd1.Fields("Inizio").Value) = 12 And Day(rrcd1.Fields("Inizio").Value) = 31 Then
            rrcd1.Fields("Inizio").Value = DateSerial(Year(rrcd1.Fields("Inizio").Value) + 1, 1, 1)
        End If
        rrcd1.Update()
        ' From here, an error shows its message and jumps to L1, which hides the bar and closes
        ' the recordsets.
        On Error GoTo L2
        ' The first row seeds the group trackers: project, currency, start and end.
        ProgettoCorrente = rrcd1.Fields("idprogetto").Value
        DataFineAggiornata = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value))
        DataInizioAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
        ValutaCorrente = rrcd1.Fields("IdValuta").Value
        Do While Not rrcd1.EOF
            rrcd1.MoveNext()
            ' Reaching the end still goes through L0, so the progress bar updates before the loop
            ' test ends the walk.
            If rrcd1.EOF Then GoTo L0
            ' Rows without a project or currency are deleted, not merged.
            If IsNt(rrcd1.Fields("idprogetto").Value) Or IsNt(rrcd1.Fields("IdValuta").Value) Then
                rrcd1.Delete(AffectEnum.adAffectCurrent)
                GoTo L0
            End If
            If Month(rrcd1.Fields("Fine").Value) = 12 And Day(rrcd1.Fields("Fine").Value) = 30 Then
                rrcd1.Fields("Fine").Value = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), 31)
            End If
            ' The 31 December check runs before the 30 December one. A start of 30 December
            ' therefore becomes 31 December, not 1 January, in one pass.
            If Month(rrcd1.Fields("Inizio").Value) = 12 And Day(rrcd1.Fields("Inizio").Value) = 31 Then
                rrcd1.Fields("Inizio").Value = DateSerial(Year(rrcd1.Fields("Inizio").Value) + 1, 1, 1)
            End If
            If Month(rrcd1.Fields("Inizio").Value) = 12 And Day(rrcd1.Fields("Inizio").Value) = 30 Then
                rrcd1.Fields("Inizio").Value = DateSerial(Year(rrcd1.Fields("Inizio").Value), 12, 31)
            End If
            ' A new project or currency starts a new group. Its first row is only normalised and
            ' becomes the new reference.
            If Not ValutaCorrente = rrcd1.Fields("IdValuta").Value Or Not ProgettoCorrente = rrcd1.Fields("idprogetto").Value Then
                ProgettoCorrente = rrcd1.Fields("idprogetto").Value
                ValutaCorrente = rrcd1.Fields("IdValuta").Value
                DataFineAggiornata = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value))
                DataInizioAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
            Else
                ' A one-day period that starts on the day the previous period ends is dropped.
                If DataFineAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                    If DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value)) = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                        rrcd1.Delete(AffectEnum.adAffectCurrent)
                        GoTo L0
                    End If
                End If
                ' The row starts before the previous period ends. If it also ends later, the
                ' previous row's end is pushed to this row's end and this row is deleted. If it
                ' ends inside the previous period, it is simply deleted.
                If DataFineAggiornata > DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                    If DataFineAggiornata < DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value)) Then
                        DataFineAggiornata = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value))
                        ' The cursor steps back to update the previous row, then forward again to
                        ' delete the current one.
                        rrcd1.MovePrevious()
                        rrcd1.Fields("Fine").Value = DateSerial(Year(DataFineAggiornata), Month(DataFineAggiornata), Day(DataFineAggiornata))
                        DataInizioAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
                        rrcd1.Update()
                        rrcd1.MoveNext()
                        rrcd1.Delete(AffectEnum.adAffectCurrent)
                        GoTo L0
                    Else
                        rrcd1.Delete(AffectEnum.adAffectCurrent)
                        GoTo L0

                    End If
                End If
                If DataFineAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                    If DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value)) = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                        rrcd1.Delete(AffectEnum.adAffectCurrent)
                        GoTo L0
                    End If
                End If
                ' A period whose start falls after its end is deleted.
                If DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) > DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value)) Then
                    rrcd1.Delete(AffectEnum.adAffectCurrent)
                    GoTo L0
                End If
                ' A gap of at least one day after the previous end is closed by moving this row's
                ' start to the day after that end. For example, previous end 31 March, this row
                ' 10–30 April: the start becomes 1 April. If the row would not reach past that
                ' day, it is deleted.
                If DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value) - 1) > DateSerial(Year(DataFineAggiornata), Month(DataFineAggiornata), Day(DataFineAggiornata)) Then
                    If rrcd1.Fields("Fine").Value > DateSerial(Year(DataFineAggiornata), Month(DataFineAggiornata), Day(DataFineAggiornata) + 1) Then
                        rrcd1.Fields("Inizio").Value = DateSerial(Year(DataFineAggiornata), Month(DataFineAggiornata), Day(DataFineAggiornata) + 1)
                    Else
                        rrcd1.Delete(AffectEnum.adAffectCurrent)
                        GoTo L0
                    End If
                End If
                ' This check runs after the start may have moved, so a row reduced to a single day
                ' is removed too.
                If DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value)) = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                    rrcd1.Delete(AffectEnum.adAffectCurrent)
                    GoTo L0
                End If
                ' A row with the same start and end as the previous kept period is a duplicate and
                ' is deleted.
                If DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value)) = DataFineAggiornata And DataInizioAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value)) Then
                    rrcd1.Delete(AffectEnum.adAffectCurrent)
                    GoTo L0

                End If
            End If
            ' For the rest of the call, errors resume at the next statement instead of jumping to
            ' L2.
            On Error Resume Next


            rrcd1.Update()
            ' The row just kept becomes the reference for the next comparison.
            ProgettoCorrente = rrcd1.Fields("idprogetto").Value
            DataFineAggiornata = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value))
            DataInizioAggiornata = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
            ValutaCorrente = rrcd1.Fields("IdValuta").Value
L0:
            ' The bar advances one step per row and wraps back to 0 once the next step would reach
            ' the maximum.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
            Else
                Passo_attuale = 0
            End If
            ProgressBar1.Value = Passo_attuale
        Loop
L1:
        ProgressBar1.Visible = False
        Close_rrcd()
        Exit Sub
L2:
        MsgBox(Err.Description)
        Resume L1
    End Sub
    ''' <summary>
    ''' Fills DataGrid1 with the branch's currencies and DataGrid2 with every ISO code and its
    ''' states. Each grid is loaded through a DataTable and a BindingSource, given auto-filter
    ''' header cells, a 10.2-pixel font and 19-pixel rows, then made read-only.
    ''' </summary>
    Private Sub Ridimensiona()
        Dim mydatat As DataTable
        Dim sourcet As BindingSource

        ' Any failing step, such as a missing column index below, is skipped and the next
        ' statement runs.
        On Error Resume Next
        Apri_Cs()

        mydatat = New DataTable
        ComTab1 = cs.CreateCommand()

        ' The query text for DataGrid1 comes from StringaCaricaValute for the current branch.
        ComTab1.CommandText = StringaCaricaValute(Id_sede)

        StringaExportDataGrid1 = ComTab1.CommandText
        mydatat.Clear()
        mydatat.Load(ComTab1.ExecuteReader())
        ComTab1.Dispose()
        DataGrid1.InitializeLifetimeService()
        sourcet = New BindingSource(mydatat, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = sourcet
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next

        End If

        DataGrid1.RowTemplate.Height = 19
        ' The connection is closed after each grid and reopened for the next.
        Cs_close(cs, ComTab1)
        DataGrid1.ReadOnly = True


        Apri_Cs()

        Dim mydata As DataTable
        Dim source As BindingSource

        mydata = New DataTable
        ComTab2 = cs.CreateCommand()
        ' Same filter as the combo, but with one row per state, so a code shared by several states
        ' appears several times.
        ComTab2.CommandText = "select isoValuta,DescStato from stati where not isoValuta is null and not isoValuta like 'euro' order by isoValuta,DescStato"
        StringaExportDataGrid2 = ComTab2.CommandText
        mydata.Clear()
        mydata.Load(ComTab2.ExecuteReader())
        ComTab2.Dispose()
        DataGrid2.InitializeLifetimeService()
        source = New BindingSource(mydata, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = source
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, ComTab2)
        DataGrid2.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Only the code (column 1) is shown. Columns 0 and 2 to 5 of the query result are hidden,
        ' while column 0 still feeds C_Valuta on double-click.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Valuta"
        DataGrid1.Columns(1).Width = 100

        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next


        DataGrid2.Columns(0).Width = 100
        DataGrid2.Columns(1).HeaderText = "Stato"
        DataGrid2.Columns(1).Width = 350

        TraduciFormDataGrid_InsValute()
    End Sub

    ''' <summary>
    ''' Saves the code in Descrizione. It is added to valute under branch 1 if missing, then to
    ''' valuteloco under Id_sede if missing. The input is then cleared and the grids reloaded.
    ''' </summary>
    Private Sub Salvataggio()
        ' Empty text, or text containing "eur" in any case, is never saved.
        If IsNt(Descrizione.Text) Or Descrizione.Text = "" Or LCase(Descrizione.Text) Like "*eur*" Then Exit Sub

        ' Answering No discards the input.
        If MsgBox(S_Salvo(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then

            C_Valuta = 0
            Descrizione.Text = ""
            Exit Sub
        End If
        If IsNt(Id_sede) Then Exit Sub
        If Descrizione.Text Like "*eur*" And Id_sede = 1 Then
            TblInput = "select * from valute where IDSEDE = 1 AND id =1001"
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("id").Value = 1001
            rrcd1.Fields("Descrizione").Value = "Euro"
            rrcd1.Fields("idsede").Value = 1
            rrcd1.Update()
            rrcd1.Close()
            sql = "delete  from valute where descrizione is null"

            EseguiSqlComm(sql)

            Close_rrcd()

            C_Valuta = 0
            On Error Resume Next

            Ridimensiona()
            C_Valuta = 0
            Descrizione.Text = ""
            Exit Sub
        End If

        If LCase(Trim(Descrizione.Text)) Like "*eur*" Then Exit Sub

        ' Single quotes are doubled so the code can sit inside the SQL literal. valute is always
        ' searched and filled under branch 1.
        TblInput = "select * from valute where Idsede = 1 AND descrizione ='" & Replace(Trim(Descrizione.Text), "'", "''") & "'"
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            ' A new master row takes the next id after the current highest one, as F_MaxIdValuta
            ' returns it.
            rrcd1.Fields("id").Value = F_MaxIdValuta() + 1

            rrcd1.Fields("Descrizione").Value = Trim(Descrizione.Text)
            rrcd1.Fields("idsede").Value = 1
            rrcd1.Update()
        End If
        rrcd1.Close()

        TblInput = "select * from valuteloco where Idsede = " & Id_sede & " AND descrizione ='" & Replace(Trim(Descrizione.Text), "'", "''") & "'"
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' A code already present for this branch is not inserted again. Only the input is cleared
        ' and the grids refreshed.
        If Not rrcd1.EOF Then
            C_Valuta = 0
            Descrizione.Text = ""
            Close_rrcd()

            On Error Resume Next

            Ridimensiona()
            Exit Sub
        End If


        If rrcd1.EOF Then rrcd1.AddNew()


        ' The branch row's id comes from F_Valuta for the trimmed code.
        rrcd1.Fields("id").Value = F_Valuta(Trim(Descrizione.Text))
        rrcd1.Fields("Descrizione").Value = Trim(Descrizione.Text)
        rrcd1.Fields("idsede").Value = Id_sede

        rrcd1.Update()
        rrcd1.Close()
        ' Removes any valute rows left without a description.
        sql = "delete  from valute where descrizione is null"

        EseguiSqlComm(sql)

        Close_rrcd()

        C_Valuta = 0
        On Error Resume Next

        Ridimensiona()

        C_Valuta = 0
        Descrizione.Text = ""

    End Sub
    ''' <summary>
    ''' For every pair of branch currency and branch project, builds cambi periods between the
    ''' project's report dates. DataPrecedente is the first day not yet covered. Each report date
    ''' ends a period, and days not covered by an existing row get a new row with rate 1 and a
    ''' calculated rate of 0.
    ''' </summary>
    Private Sub Memorizza_Tassi()

        If IsNt(Id_sede) Then Exit Sub
        ' The join produces one row for each currency of the branch times each project of that
        ' branch.
        TblInput = "select valuteloco.*, progetti.id AS IdProgetto, progetti.IdDateStart AS DataInizio, progetti.IdDateProroga AS DataFine from valuteloco INNER JOIN progetti ON valuteloco.IdSede = progetti.IdSede"
        TblInput = TblInput & " Where (valuteloco.IdSede = " & Id_sede & ")"
        rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = rrcd2.RecordCount
            ' The progress step is computed per pair, but it is added once per report date as well
            ' as once per pair. The value is clamped at the maximum.
            Passi = ProgressBar1.Maximum / Passi
            Passo_attuale = 0
            rrcd2.MoveFirst()
        End If
        Do While Not rrcd2.EOF
            ' Id 1001 is the id Salvataggio writes with the description Euro, and no periods are
            ' built for it.
            If rrcd2.Fields("id").Value = 1001 Then GoTo L1

            ' Report dates between the project's start and its extended end, sorted. Dates are
            ' passed as year-month-day text with CONVERT style 102.
            TblOutput = "SELECT IdData From datereport WHERE (ID = " & rrcd2.Fields("idprogetto").Value & " )" & " AND (KindOfReport LIKE N'report') and " & " (IdData BETWEEN  CONVERT(DATETIME, '" & Year(rrcd2.Fields("DataInizio").Value) & "-" & Month(rrcd2.Fields("DataInizio").Value) & "-" & Day(rrcd2.Fields("DataInizio").Value) & "', 102) AND " & " CONVERT(DATETIME, '" & Year(rrcd2.Fields("DataFine").Value) & "-" & Month(rrcd2.Fields("DataFine").Value) & "-" & Day(rrcd2.Fields("DataFine").Value) & "', 102)  " & ")" & " order by iddata"

            rrcd0.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An empty report-date list skips this currency and project row.
            If rrcd0.EOF Then
                rrcd0.Close()
                GoTo L1
            End If
            ' Scanning starts on the project's start date.
            Dim DataPrecedente As Date = CType(rrcd2.Fields("DataInizio").Value, Date)

            rrcd0.MoveFirst()
            Do While Not rrcd0.EOF
                Dim DataCorrente As Date = DateSerial(Year(rrcd0.Fields("iddata").Value), Month(rrcd0.Fields("iddata").Value), Day(rrcd0.Fields("iddata").Value))
                ' Runs until the covered range reaches the current report date. Each branch moves
                ' DataPrecedente forward.
                Do While DataPrecedente < DataCorrente
                    TblInput = "SELECT * FROM  cambi  "
                    TblInput = TblInput & " where idValuta =" & rrcd2.Fields("id").Value
                    ' Only rows starting on or after the first uncovered day are read, earliest
                    ' first.
                    TblInput = TblInput & " and Inizio >= CONVERT(DATETIME,  '" & Year(DataPrecedente) & "-" & Month(DataPrecedente) & "-" & Day(DataPrecedente) & "',102)"
                    TblInput = TblInput & " and Idprogetto = " & rrcd2.Fields("idprogetto").Value
                    TblInput = TblInput & " and idsede = " & Id_sede
                    TblInput = TblInput & " order by inizio, fine"

                    rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    ' With no such row, a period from the uncovered day to the report date is
                    ' inserted. For example, project start 1 January and report dates 31 March and
                    ' 30 June give 1 January–31 March, then 1 April–30 June.
                    If rrcd1.EOF Then
                        rrcd1.AddNew()

                        rrcd1.Fields("Fine").Value = DateSerial(Year(DataCorrente), Month(DataCorrente), Day(DataCorrente))

                        rrcd1.Fields("Inizio").Value = DateSerial(Year(DataPrecedente), Month(DataPrecedente), Day(DataPrecedente))
                        If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
                            rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
                        End If
                        rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
                        rrcd1.Fields("TassoCalcolato").Value = 0
                        rrcd1.Fields("Tasso").Value = 1
                        rrcd1.Fields("idsede").Value = Id_sede

                        rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value

                        rrcd1.Update()
                        DataPrecedente = DateSerial(Year(DataCorrente), Month(DataCorrente), Day(DataCorrente) + 1)
                    Else
                        rrcd1.MoveFirst()
                        ' A row whose start is after its end has its start pulled back to its end
                        ' first.
                        If rrcd1.Fields("Inizio").Value > rrcd1.Fields("Fine").Value Then
                            rrcd1.Fields("Inizio").Value = rrcd1.Fields("Fine").Value
                            rrcd1.Update()
                            rrcd1.MoveFirst()
                        End If

                        Dim DataInizioRecord As Date = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value))
                        ' The query only returns rows starting on or after DataPrecedente. This
                        ' branch is therefore a row starting on the uncovered day itself.
                        If Not DataPrecedente < DataInizioRecord Then

                            ' If the row ends before the report date, the scan jumps to the day
                            ' after its end. Otherwise the row is split at the report date.
                            If DataCorrente > rrcd1.Fields("Fine").Value Then
                                DataPrecedente = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value) + 1)
                            Else
                                Dim TassoEsistente As Object = rrcd1.Fields("Tasso").Value
                                Dim TassoCalcolatoEsistente As Object = rrcd1.Fields("TassoCalcolato").Value
                                ' The existing row now starts the day after the report date (OA
                                ' date plus 1). A new row from the uncovered day to the report
                                ' date copies its two rates.
                                rrcd1.Fields("Inizio").Value = Date.FromOADate(DataCorrente.ToOADate() + 1)

                                rrcd1.Update()
                                rrcd1.AddNew()
                                rrcd1.Fields("Fine").Value = DateSerial(Year(DataCorrente), Month(DataCorrente), Day(DataCorrente))

                                rrcd1.Fields("Inizio").Value = DateSerial(Year(DataPrecedente), Month(DataPrecedente), Day(DataPrecedente))
                                If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
                                    rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
                                End If

                                rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
                                rrcd1.Fields("TassoCalcolato").Value = TassoCalcolatoEsistente
                                rrcd1.Fields("Tasso").Value = TassoEsistente
                                rrcd1.Fields("idsede").Value = Id_sede
                                rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
                                DataPrecedente = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value) + 1)
                                rrcd1.Update()
                            End If
                        Else
                            ' Day before the existing row starts. It becomes the end of the gap
                            ' row inserted below.
                            DataInizioRecord = DateSerial(Year(rrcd1.Fields("Inizio").Value), Month(rrcd1.Fields("Inizio").Value), Day(rrcd1.Fields("Inizio").Value) - 1)

                            ' The existing row starts later. If it starts no later than the current
                            ' start, the scan jumps past its end. Otherwise the gap up to the day
                            ' before it is filled with a new row.
                            Select Case DataInizioRecord
                                Case Is < DataPrecedente
                                    DataPrecedente = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value) + 1)
                                Case Else
                                    rrcd1.AddNew()
                                    ' For example, uncovered from 1 January and a row starting 15
                                    ' January: a gap row 1–14 January is inserted and the scan
                                    ' resumes on 15 January.
                                    rrcd1.Fields("Fine").Value = DateSerial(Year(DataInizioRecord), Month(DataInizioRecord), Day(DataInizioRecord))

                                    rrcd1.Fields("Inizio").Value = DateSerial(Year(DataPrecedente), Month(DataPrecedente), Day(DataPrecedente))
                                    If rrcd1.Fields("Fine").Value < rrcd1.Fields("Inizio").Value Then
                                        rrcd1.Fields("Fine").Value = rrcd1.Fields("Inizio").Value
                                    End If

                                    rrcd1.Fields("idprogetto").Value = rrcd2.Fields("idprogetto").Value
                                    rrcd1.Fields("TassoCalcolato").Value = 0

                                    rrcd1.Fields("Tasso").Value = 1

                                    rrcd1.Fields("idsede").Value = Id_sede

                                    rrcd1.Fields("IdValuta").Value = rrcd2.Fields("id").Value
                                    DataPrecedente = DateSerial(Year(rrcd1.Fields("Fine").Value), Month(rrcd1.Fields("Fine").Value), Day(rrcd1.Fields("Fine").Value) + 1)
                                    rrcd1.Update()
                            End Select
                        End If
                    End If
                    rrcd1.Close()
                Loop
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
                ProgressBar1.Value = Passo_attuale

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            ' From here, errors in later pairs resume at the next statement.
            On Error Resume Next

' Skipped pairs, such as currency 1001 or no report dates, still advance the progress bar.
L1:
            Passo_attuale = Passo_attuale + Passi
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
            ProgressBar1.Value = Passo_attuale

            rrcd2.MoveNext()
        Loop
        Close_rrcd()
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Memorizza_Tassi runs before AggiornaCambiMP, so the periods it inserts are then merged and
    ''' normalised.
    ''' </summary>
    Private Sub InsValute_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' Errors in any step are skipped, so Back_Form is still reached.
        On Error Resume Next
        Memorizza_Tassi()
        AggiornaCambiMP()
        ' For projects with an id above 10000001, their branch is copied onto every cambi and
        ' cambidiretti row of that project.
        rrcd0.Open("Select id,idsede from progetti where id > 10000001", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            Do While Not rrcd0.EOF
                Dim IdSed As Integer = rrcd0.Fields("idsede").Value
                Dim ProgId As Integer = rrcd0.Fields("id").Value
                EseguiSqlComm("update cambi set idsede = " & IdSed & " where idprogetto =" & ProgId)
                EseguiSqlComm("update cambidiretti set idsede = " & IdSed & " where idprogetto = " & ProgId)
                rrcd0.MoveNext()
            Loop
        End If
        Close_rrcd()
        ' Back_Form runs after all database work on close.
        Back_Form()
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        Select Case eventArgs.KeyCode
            ' F12 resets the template and every existing row to a height of 19 pixels.
            Case Keys.F12
                Me.DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In Me.DataGrid1.Rows
                    r.Height = 19
                Next
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Copies the clicked ISO code (column 0) into the input without saving. Enter or Tab then
    ''' saves it.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        With DataGrid2.Rows(DataGrid2.CurrentRow.Index)

            On Error Resume Next
            Descrizione.Text = .Cells(0).Value
        End With
        Descrizione.Focus()
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub

        Select Case eventArgs.KeyCode
            Case Keys.F12
                Me.DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In Me.DataGrid2.Rows
                    r.Height = 19
                Next
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Sets label texts by client language: EN, ES, PO and FR each have a case. Any other value
    ''' gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormInsvalute()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Label2.Text = "Branch"
                Label21.Text = "Inserting currencies"
                Label3.Text = "Iso Curr"
                Sede.Text = "Branch"
            Case "ES"
                Label2.Text = "Rama"
                Label21.Text = "Inserción de monedas"
                Label3.Text = "Iso Curr"
                Sede.Text = "Rama"
            Case "PO"
                Label2.Text = "Filial"
                Label21.Text = "Inserção de moedas"
                Label3.Text = "Iso Moeda"
                Sede.Text = "Filial"
            Case "FR"
                Label2.Text = "Branche"
                Label21.Text = "Insertion devises"
                Label3.Text = "Taux Iso"
                Sede.Text = "Branche"
            Case Else
                Label2.Text = "Sede"
                Label21.Text = "Inserimento valute"
                Label3.Text = "Iso Valuta"
                Sede.Text = "Sede"
        End Select

    End Sub


End Class
