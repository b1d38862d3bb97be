' Maintains a table of exchange rates per currency, each row holding a start date, an end date and
' a rate, through a grid and three entry boxes. Choosing a currency in DCValute sets IsoValuta,
' and Ridimensiona reloads the grid for it with two check columns. Leaving Inizio looks for a row
' with the same currency and start date and, when one exists, puts its id in C_cambio and fills
' the other boxes. Enter or Tab moves from Inizio to Fine to Tasso, and on Tasso it calls
' Salvataggio, which edits the matching row or adds a new one, after which the boxes are cleared.
' Double-clicking a grid row loads it into the boxes and stores its position so the reloaded grid
' scrolls back to it.
Option Strict Off
Option Explicit On
Friend Class CambiUn
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Currency code that filters the grid and is written into each saved row.
    ''' </summary>
    Dim IsoValuta As String
    Dim Command As New SqlClient.SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Id of the row being edited; it is reset to 0 after a save or a clear.
    ''' </summary>
    Dim C_cambio As Double

    Dim ImportoConVirgola As String
    'to detect errors
    Dim valida As Boolean
    Dim Val_Data As String

    ''' <summary>
    ''' Grid row index taken by Visualizza, used by Ridimensiona to scroll back after a reload.
    ''' </summary>
    Dim Absolute_Position As Double

    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted

        ' A commit with no selected value is ignored; otherwise the trimmed value becomes the
        ' current currency, the grid reloads and input moves to the start date.
        If DCValute.SelectedValue Is Nothing Then

            Exit Sub

        End If
        IsoValuta = DCValute.SelectedValue
        IsoValuta = Trim(IsoValuta)

        DCValute.Text = IsoValuta

        Trim(DCValute.SelectedText)
        On Error Resume Next
        Ridimensiona()

        Inizio.Focus()

    End Sub

    Private Sub CaricaDcValute()
        On Error Resume Next

        ' Grouping by description lists each name once, under its smallest id, and rows with no
        ' description are left out. The description is aliased IsoValuta and is both the shown and
        ' the returned member, so that text is what gets stored as the currency.
        sql = "SELECT Min(id) as Id, Descrizione as Isovaluta " & _
                " FROM  Valute where not Descrizione is null" & _
                " group by Descrizione " & _
                " order BY Descrizione"

        CaricaValoriControlli.CaricaCB(DCValute, sql, "IsoValuta", "IsoValuta")

    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress

        ' Enter or Tab also accepts typed text, so a currency typed rather than picked from the
        ' list still filters the grid.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then 'invio o tab

            eventArgs.Handled = True

            IsoValuta = Trim(DCValute.Text)

            Ridimensiona()

            Inizio.Focus()

        End If
    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        Visualizza()
        Inizio.Focus()

    End Sub

    Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter

        If IsNt(Inizio.Text) Or Not IsDate(Inizio.Text) Then Inizio.Focus() : Exit Sub
        ' An empty end date defaults to day 0 of the next month, which is the last day of the
        ' start month; for December, month 13 rolls into the next year and day 0 falls back to the
        ' last day of December.
        If IsNt(Fine.Text) Then Fine.Text = DateSerial(Year(CDate(Inizio.Text)), Month(CDate(Inizio.Text)) + 1, 0)
        With Fine : .Select(0, Len(.Text)) : End With

    End Sub

    Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then 'invio o tab

            eventArgs.Handled = True

            Tasso.Focus()

        End If
    End Sub

    Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave

        Val_Data = Fine.Text

        ' Formatta_data gets the text and the valida flag; the flag it leaves decides below
        ' whether the normalised text goes back or the box keeps focus.
        Formatta_data(Val_Data, valida)

        ' Empty text may leave the box, but invalid text is selected and kept for retyping.
        If valida = False And IsNt(Val_Data) = False Then
            With Fine : .Select(0, Len(.Text)) : End With

            Fine.Focus()

        Else

            If valida = True Then
                Fine.Text = Val_Data

            End If
        End If

    End Sub
    Private Sub CambiUn_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Labels are translated and the grid is loaded before the combo is filled.
        TraduciFormCambiUn()

        On Error Resume Next
        Ridimensiona()

        CaricaDcValute()

    End Sub
    Private Sub Ridimensiona()

        On Error Resume Next

        ' While IsNt reports no currency, the routine returns before querying, so the grid stays
        ' blank until one is chosen.
        If IsNt(IsoValuta) Then Exit Sub

        sql = "SELECT  id,"
        sql = sql & vbCrLf & " isoValuta,"

        sql = sql & vbCrLf & " inizio,"
        sql = sql & vbCrLf & " fine,"
        sql = sql & vbCrLf & " tasso "
        ' CheckE reads 'Doubled' when more than one row of the same currency shares this start
        ' date.
        sql = sql & vbCrLf & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   CambiUN CIE WHERE Isovaluta = CambiUN.Isovaluta AND Inizio = CambiUN.Inizio) > 1 THEN 'Doubled' ELSE '' END AS CheckE"

        ' 'Date Error' marks an overlap: if an earlier-starting row of the same currency ends on
        ' day 31 and this row starts on day 20, the MAX of 31 is at least 20.
        sql = sql & vbCrLf & ", CASE WHEN "
        sql = sql & vbCrLf & "         (SELECT MAX(Fine)  From  cambiUN AS CD1 "
        sql = sql & vbCrLf & "              Where  (Inizio <  cambiUN.Inizio) "
        sql = sql & vbCrLf & "              And (isoValuta =  cambiUN.isoValuta))  "
        sql = sql & vbCrLf & " >= cambiUN.Inizio  "
        sql = sql & vbCrLf & " Then 'Date Error' "

        sql = sql & vbCrLf & " WHEN "
        ' 'Check Rate' is reached only when there is no date error, for a rate of exactly 0 or 1.
        sql = sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Check Rate'"
        sql = sql & vbCrLf & " ELSE '' END AS Err_date"

        sql = sql & vbCrLf & " FROM  cambiun "
        ' Single quotes are doubled so the currency text stays one SQL literal.
        If IsNt(IsoValuta) = False Then sql = sql & vbCrLf & " where isoValuta like '" & Replace(IsoValuta, "'", "''") & "'"

        sql = sql & vbCrLf & " ORDER BY isoValuta,Inizio,Fine"

        Apri_Cs()

        Dim Dati As New DataTable

        Command = cs.CreateCommand
        Command.CommandText = sql

        StringaExportDataGrid1 = Command.CommandText

        Dati.Clear()
        ' The reader is fully copied into the DataTable, so the command and the connection can be
        ' released before the grid is styled.
        Dati.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim Viewsource As New BindingSource(Dati, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Viewsource

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In Me.DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell built from the existing
                ' one, so the columns gain filter drop-downs.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)

            Next

        End If

        DataGrid1.AutoResizeColumns()

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        On Error Resume Next

        DataGrid1.Columns(0).Visible = False
        For i = 0 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(0).Visible = False
        ' Column indices follow the SELECT list: 0 id (hidden), 1 currency, 2 start, 3 end, 4
        ' rate, and then the two check columns.
        DataGrid1.Columns(1).HeaderText = "Iso Valuta"
        DataGrid1.Columns(1).Width = 40
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(2).HeaderText = "From"

        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(3).HeaderText = "Up to"

        DataGrid1.Columns(4).Width = 90
        ' The grid shows four decimals, while the entry boxes use six.
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(4).HeaderText = "Exchange rate "

        For i = 2 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        ' This runs after the headers above are set, so any text it assigns replaces them.
        TraduciPFormsCondDG_14.TraduciFormDataGrid_cambiUn()

        ' The grid selects its first row on binding; that selection is cleared so that only the
        ' restored row stays highlighted. An index beyond the reloaded rows is skipped by Resume
        ' Next.
        If Not IsNt(Absolute_Position) Then

            DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Absolute_Position).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Clears the boxes and drops the id last edited, so the next start date is looked up afresh.
    ''' </summary>
    Private Sub Azzera()
        C_cambio = 0
        Inizio.Text = ""
        Fine.Text = ""
        Tasso.Text = ""

        On Error Resume Next
    End Sub

    Private Sub Salvataggio()

        ' Both dates must parse; Errore then tells Tasso_KeyPress to keep what was typed instead
        ' of clearing it.
        If Not IsDate(Inizio.Text) Then

            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True

            Exit Sub
        End If
        If Not IsDate(Fine.Text) Then

            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True

            Exit Sub

        End If

        ' A non-numeric rate is saved as the text "0,00", which the grid then flags as 'Check
        ' Rate'.
        If Not IsNumeric(Tasso.Text) Then Tasso.Text = "0,00"

        ' Without a known id the row is found by currency and start date, so saving a start date
        ' that already exists edits that row instead of adding a second one.
        If IsNt(C_cambio) Then

            TblInput = "select * from cambiun  where Isovaluta ='" & Replace(IsoValuta, "'", "''") & "' and inizio =" & StringaData(Inizio.Text)

            ' Keyset cursor with pessimistic locking, so the row can be edited in place.
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else

            TblInput = "select * from cambiun  where id=" & CStr(C_cambio)
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        End If
        ' From here errors do not stop the routine; this statement clears Err, so the check after
        ' Update sees any error raised while filling or updating the row.
        On Error Resume Next

        ' An empty result turns the same assignments into an insert.
        If rrcd1.EOF = True Then rrcd1.AddNew()
        rrcd1.Fields("IsoValuta").Value = IsoValuta

        rrcd1.Fields("Inizio").Value = Inizio.Text
        rrcd1.Fields("Fine").Value = Fine.Text
        rrcd1.Fields("Tasso").Value = Tasso.Text

        rrcd1.Update()
        If Err.Number <> 0 Then
            Risposta = MsgBox(Err.Description, MsgBoxStyle.Critical)
            ' Pending changes are discarded before the shared recordset is closed.
            rrcd1.CancelUpdate()
            Close_rrcd()
            Errore = True
            Exit Sub
        End If

        Close_rrcd()

        On Error Resume Next
        C_cambio = 0

        Ridimensiona()

    End Sub

    Private Sub CambiUn_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Close_rrcd()

        Back_Form()

    End Sub

    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter

        ' Selecting all the text on entry lets typing replace the old value.
        With Inizio : .Select(0, Len(.Text)) : End With

    End Sub

    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then 'invio o tab

            eventArgs.Handled = True
            Fine.Focus()

        End If
    End Sub

    Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave

        Val_Data = Inizio.Text

        Formatta_data(Val_Data, valida)

        If valida = False And IsNt(Val_Data) = False Then
            With Inizio : .Select(0, Len(.Text)) : End With

            Inizio.Focus()
            Exit Sub

        Else

            If valida = True Then
                Inizio.Text = Val_Data

            End If
        End If

        ' The lookup reads the combo text rather than IsoValuta and runs only when both the
        ' currency and the start date are filled.
        If IsNt(DCValute.Text) = False And IsNt(Inizio.Text) = False Then

            TblInput = "Select "

            TblInput = TblInput & " * from cambiun"
            TblInput = TblInput & " where "

            TblInput = TblInput & " isoValuta like  '" & Replace(Trim(DCValute.Text), "'", "''") & "'"
            TblInput = TblInput & " and "

            TblInput = TblInput & " inizio = "
            ' The literal is built from date parts, so the machine's date format does not change
            ' it; day 5 of month 3 in year Y becomes 'Y-3-5'.
            TblInput = TblInput & " CONVERT(DATETIME, '" & Year(CDate(Inizio.Text)) & "-" & Month(CDate(Inizio.Text)) & "-" & Day(CDate(Inizio.Text)) & "', 102)"

            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' A match puts its id in C_cambio so the save edits that row; with no match C_cambio
            ' keeps its current value.
            If rrcd0.EOF = False Then

                C_cambio = rrcd0.Fields("id").Value
                Fine.Text = rrcd0.Fields("Fine").Value
                Tasso.Text = FormatNumber(rrcd0.Fields("Tasso").Value, 6)

            End If

            rrcd0.Close()

        End If

    End Sub

    Private Sub Tasso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter

        On Error Resume Next
        ' Text that cannot be formatted is left as it is and is selected for retyping.
        Tasso.Text = FormatNumber(Tasso.Text, 6)
        With Tasso : .Select(0, Len(.Text)) : End With
    End Sub

    Private Sub Tasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then 'invio o tab
            eventArgs.Handled = True

            ' The text goes through ControllaVirgolaSei and is then formatted to six decimals; a
            ' rate that is still not numeric keeps the focus here.
            If Not IsNt(Tasso.Text) Then
                ImportoConVirgola = Tasso.Text

                ControllaVirgolaSei(ImportoConVirgola)
                Tasso.Text = FormatNumber(ImportoConVirgola, 6)

            End If
            If IsNumeric(Tasso.Text) = False Then
                With Tasso : .Select(0, Len(.Text)) : End With
                Exit Sub
            End If
            ' Errore is reset first so that a failure from an earlier save does not block this
            ' one.
            Errore = False
            Salvataggio()
            If Errore = False Then
                ' Only after a successful save are the boxes cleared and focus returned to the
                ' currency for the next entry.
                Ridimensiona()
                Azzera()
                DCValute.Focus()
            End If

        End If

    End Sub

    Private Sub Visualizza()

        ' Cells are read by column name, and any empty cell leaves the matching box unchanged.
        If DataGrid1.CurrentRow Is Nothing Then Exit Sub

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value) Then
            C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value

        End If

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value) Then
            IsoValuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value
            IsoValuta = Trim(IsoValuta)
            DCValute.Text = IsoValuta
        Else
            IsoValuta = ""
        End If

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value) Then Inizio.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value) Then Fine.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value) Then Tasso.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value, 6)

        Absolute_Position = DataGrid1.CurrentRow.Index
    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 resets the height of new rows and of every existing row to 19 pixels.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then 'generale

            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub

        Else

        End If

    End Sub
    Private Sub TraduciFormCambiUn()

        On Error Resume Next

        'Select Case
        Select Case Id_LinguaClient
            ' The language code picks the label texts; any other code, including an unset one,
            ' falls through to the Italian texts.
            Case "EN"

                Label2.Text = "Currency"
                Label25.Text = "Insertion UN Rates"
                Label3.Text = "From"
                Label4.Text = "To"
                Label5.Text = "Rate"

            Case "ES"
                Label2.Text = "Divisa"
                Label25.Text = "Inserción Tarifa ONU"
                Label3.Text = "De"
                Label4.Text = "Para"
                Label5.Text = "Tarifa"
            Case "PO"
                Label2.Text = "Divisa"
                Label25.Text = "Inserindo Taxa ONU"
                Label3.Text = "De"
                Label4.Text = "A"
                Label5.Text = "Taxa"
            Case "FR"
                Label2.Text = "Devise"
                Label25.Text = "Insertion Taux ONU"
                Label3.Text = "Depuis"
                Label4.Text = "À"
                Label5.Text = "Taux"

            Case Else
                Label2.Text = "Valuta"
                Label25.Text = "Inserimento Tassi UN"
                Label3.Text = "Dal"
                Label4.Text = "Al"
                Label5.Text = "Tasso"

        End Select

    End Sub

    ''' <summary>
    ''' Declared WithEvents so handlers can attach with Handles; the &amp; makes A its access key.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

End Class
