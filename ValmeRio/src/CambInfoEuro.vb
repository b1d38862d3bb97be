''' <summary>
''' Maintains per-currency exchange-rate periods in the cambiInfoEuro table: the user picks a
''' currency, and the grid is reloaded with that currency's rows plus two computed check columns.
''' Typing a start date looks up an existing row for that currency and start, and fills in its end
''' date and rate. Pressing Enter or Tab in the rate field saves the row through an ADO recordset,
''' updating or inserting as needed, then reloads the grid at the same position. The handlers share
''' state through form fields: IsoValuta is the current currency, C_cambio is the id of the row
''' being edited, and Absolute_Position is the grid row to return to.
''' </summary>
Friend Class CambInfoEuro
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reassigned from the connection for each grid query and disposed once the reader has been
    ''' loaded.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Id of the row being edited. It is set by Visualizza or by the start-date lookup in
    ''' Inizio_Leave, and reset to 0 by Azzera and after each save; Salvataggio uses it to choose
    ''' between locating the row by id or by currency and start date.
    ''' </summary>
    Dim C_cambio As Double
    Dim ImportoConVirgola As String
    Dim IsoValuta As String
    Dim valida As Boolean
    Dim Val_Data As String
''' <summary>
''' Grid row index saved before a reload so that Ridimensiona can scroll back to it and select it.
''' </summary>
Dim Absolute_Position As Double
''' <summary>
''' Errore is cleared by Tasso_KeyPress, set by Salvataggio on any failure, and checked afterwards
''' to decide whether the inputs are cleared.
''' </summary>
Dim Salvataggio_dati,Errore As Boolean



''' <summary>
''' Committing a selection makes it the current currency, reloads the grid filtered to it, and moves
''' focus to the start date.
''' </summary>
Private Sub DCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted

    If DCValute.SelectedValue Is Nothing Then Exit Sub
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
    ' Grouping by Descrizione lists each description once even if Valute repeats it; the alias
    ' makes the description serve as both display text and value.
    sql = "SELECT Min(id) as Id, Descrizione as Isovaluta " & " FROM " & " Valute where not Descrizione is null group by Descrizione "
    sql = sql & " order BY Descrizione"
CaricaValoriControlli.CaricaCB(DCValute, sql, "IsoValuta", "IsoValuta" )

End Sub
Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
    With DCValute
        DCValute.Select(0, Len(DCValute.Text))
    End With
End Sub

Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    ' Enter or Tab accepts whatever text is typed, so the current currency can be set without
    ' choosing from the list.
    If KeyAscii = 13 Or KeyAscii = 9 Then
        eventArgs.Handled = True
        IsoValuta = Trim(DCValute.Text)
        With DCValute
        On Error Resume Next
        Ridimensiona()
        Inizio.Focus()
        End With

    End If

End Sub

Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub

Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick
    Visualizza()
    Inizio.Focus()

End Sub

Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
    ' An end date cannot be proposed without a valid start date, so focus goes back to it.
    If IsNt(Inizio.Text) Or Not IsDate(Inizio.Text) Then
        Inizio.Focus()
        Exit Sub
    End If
    ' Proposes the last day of the start month: day 0 of the following month rolls back one day,
    ' so a start in month 3 gives day 31 of month 3, and month 12 + 1 = 13 gives the last day of
    ' December.
    If IsNt(Fine.Text) Then Fine.Text = DateSerial(Year(CDate(Inizio.Text)), Month(CDate(Inizio.Text)) + 1, 0)

    With Fine
        Fine.Select(0, Len(Fine.Text))
    End With

End Sub

Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Or KeyAscii = 9 Then
        eventArgs.Handled = True
        Tasso.Focus()
    End If

End Sub

''' <summary>
''' Formatta_data normalises Val_Data in place and sets valida; invalid non-empty text keeps focus
''' here, while empty text may leave.
''' </summary>
Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave

    Val_Data = Fine.Text
    Formatta_data(Val_Data, valida)

    If valida = False And IsNt(Val_Data) = False Then
        With Fine
            Fine.Select(0, Len(Fine.Text))
        End With
        Fine.Focus()
    ElseIf valida Then
        Fine.Text = Val_Data
    End If
End Sub

Private Sub CambInfoEuro_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
    ' Labels are translated first; Ridimensiona exits at once here because no currency has been
    ' chosen yet, and only then is the currency list loaded.
    TraduciFormCambInfoEuro()
    On Error Resume Next
    Ridimensiona()
    CaricaDcValute()
    On Error Resume Next
End Sub
 Private Sub Ridimensiona()
    On Error Resume Next
    ' With no currency chosen, the grid is left as it is.
    If IsNt(IsoValuta) Then Exit Sub
    sql = "SELECT  idautonumber,isoValuta,inizio,fine,tasso  "
    ' CheckE marks a row 'Doubled' when more than one row of its currency shares its start date,
    ' or shares its end date (this second test is skipped when the start falls on day 31).
    sql = sql & vbCrLf & ", CASE WHEN " & _
    " (SELECT  COUNT(Inizio) " & _
    " FROM  " & _
    " cambiInfoEuro CIE" & _
    " WHERE Isovaluta = cambiInfoEuro.Isovaluta AND Inizio = cambiInfoEuro.Inizio" & _
    ") > 1 THEN 'Doubled' " & _
    "  WHEN  " & _
    " (Select  COUNT(Fine)   FROM" & _
    " cambiInfoEuro CIE" & _
    " WHERE Isovaluta = cambiInfoEuro.Isovaluta" & _
    " And Fine = cambiInfoEuro.Fine and not Day(inizio) = 31) > 1 Then 'Doubled' " & _
    "ELSE '' END AS CheckE"
    ' Err_date reports 'Date Error' when an earlier-starting row of the same currency ends on or
    ' after this row's start, except for starts on day 31. Because AND binds before OR, any row
    ' with rate 0 gets 'Missing Rate' whatever its currency. Non-euro rows at rate 1 also get
    ' 'Missing Rate'; euro rows get 'Not Necessary' at rate 1 and 'Wrong Rate' otherwise.
    sql = sql & vbCrLf & ", CASE WHEN "
    sql = sql & vbCrLf & "         (SELECT MAX(Fine)" & _
    " From  cambiInfoEuro AS CD1" & vbCrLf & _
    "              Where  (Inizio <  cambiInfoEuro.Inizio)" & vbCrLf & _
    "              And (isoValuta =  cambiInfoEuro.isoValuta)" & _
    ") >= cambiInfoEuro.Inizio AND NOT  (Day(Inizio) =31)" & _
    vbCrLf & " Then 'Date Error'" & vbCrLf & _
    " WHEN " & vbCrLf & _
    "     (Not isoValuta like'eur%' AND   tasso = 1 Or tasso =0)  Then 'Missing Rate'" & vbCrLf & _
    " WHEN " & vbCrLf & _
    "       tasso = 0  Then 'Wrong Rate'" & vbCrLf & _
    " WHEN " & vbCrLf & _
        "     (isoValuta like'eur%' AND  NOT tasso = 1 )  Then 'Wrong Rate'" & vbCrLf & _
        " WHEN " & vbCrLf & _
        "     (isoValuta like'eur%' AND   tasso = 1 )  Then 'Not Necessary'" & vbCrLf & _
        " ELSE '' END AS Err_date"
    sql = sql & vbCrLf & _
    " FROM  cambiInfoEuro "
    ' IsoValuta is never empty here because of the early exit, so the filter is applied; quotes
    ' are doubled for the SQL literal.
    If Not IsNt(IsoValuta) Then sql = sql & vbCrLf & " where isoValuta = '" & Replace(IsoValuta, "'", "''") & "'"
    sql = sql & vbCrLf & " ORDER BY isoValuta,Inizio,Fine"
    Apri_Cs()
        Dim dt As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
            dt.Clear()
            dt.Load(Command.ExecuteReader)
            Command.Dispose()
   
        DataGrid1.InitializeLifetimeService()
        Dim dv As New BindingSource(dt, Nothing)
    DataGrid1.ReadOnly = False
    DataGrid1.DataSource = dv
        If Not DataGrid1.DataSource Is Nothing Then
            'Add Autofiltering to Grid
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header cell so the user can filter
                ' every column.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next col
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)


        DataGrid1.ReadOnly = True
        ' Column indexes follow the SELECT order: 0 idautonumber (hidden), 1 isoValuta, 2 inizio,
        ' 3 fine, 4 tasso; the check columns keep their aliases as headers.
        DataGrid1.Columns(0).Visible = False

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).HeaderText = "Iso Valuta"
        DataGrid1.Columns(1).Width = 40

        DataGrid1.Columns(2).HeaderText = "From"
        DataGrid1.Columns(2).Width = 70

        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(3).HeaderText = "Up to"

        DataGrid1.Columns(4).Width = 90
        ' Shows four decimals with grouping, so a rate of 1.234567 displays as 1.2346.
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(4).HeaderText = "Exchange rate "

        For i = 2 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        TraduciFormDataGrid_cambInfoEuro()

        On Error Resume Next
        ' The grid is scrolled to the remembered row and that row alone is selected; under Resume
        ' Next, an index past the end of the reloaded rows is ignored.
        If Not (IsNt(Absolute_Position)) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Absolute_Position).Selected = True

        End If

End Sub
''' <summary>
''' Clearing C_cambio makes the next save locate its row by currency and start date.
''' </summary>
Private Sub Azzera()
        C_cambio = 0
        Inizio.Text = ""
        Fine.Text = ""
        Tasso.Text = ""
End Sub

''' <summary>
''' Both dates must parse or the save stops with Errore set. A non-numeric rate is stored as "0,00",
''' which the grid then flags as 'Missing Rate'.
''' </summary>
Private Sub Salvataggio()
        If IsDate(Inizio.Text) = False Then
            Risposta = MsgBox(S_wrongdate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsDate(Fine.Text) = False Then
            Risposta = MsgBox(S_wrongdate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNumeric(Tasso.Text) = False Then
            Tasso.Text = "0,00"
        End If
    ' A new entry looks for an existing row with the same currency and start date; an edited entry
    ' goes straight to its id.
    If IsNt(C_cambio) Then
        TblInput = "select * from cambiInfoeuro " & _
            " where Isovaluta ='" & Replace(IsoValuta, "'", "''") & "' and inizio =" & _
        stringadata(Inizio.Text)

        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    Else
        TblInput = "select * from cambiInfoeuro " & _
        " where idautonumber=" & CStr(C_cambio)
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    End If
    ' Errors no longer raise from here, so Err.Number after Update is the only failure signal: the
    ' message is shown, Errore is set, and the pending change is cancelled.
    On Error Resume Next
    ' No matching row means AddNew, so the same code either inserts or overwrites.
    If rrcd1.EOF = True Then
        rrcd1.AddNew()
    End If
    rrcd1.Fields.Item("IsoValuta").Value = IsoValuta
    rrcd1.Fields.Item("Inizio").Value = Inizio.Text
    rrcd1.Fields.Item("Fine").Value = Fine.Text
    rrcd1.Fields.Item("Tasso").Value = Tasso.Text
rrcd1.Update()
    If Err.Number <> 0 Then
        Errore = True
        Risposta = MsgBox(Err.Description, MsgBoxStyle.Critical)
        rrcd1.CancelUpdate()
    End If
    Close_rrcd()
    On Error Resume Next
    On Error Resume Next
    C_cambio = 0
    ' The current grid row is remembered before the reload so the user stays at the same place in
    ' the list.
    Absolute_Position = DataGrid1.CurrentRow.Index
    Ridimensiona()

End Sub

Private Sub CambInfoEuro_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Releases the shared recordset before Back_Form runs.
    Close_rrcd()
    Back_Form()
End Sub

Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
    With Inizio
        Inizio.Select(0, Len(Inizio.Text))
    End With
End Sub

Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Or KeyAscii = 9 Then
        eventArgs.Handled = True
        Fine.Focus()
    End If
End Sub

Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
    Val_Data = Inizio.Text
    Formatta_data(Val_Data, valida)

    If valida = False And IsNt(Val_Data) = False Then
        With Inizio
            Inizio.Select(0, Len(Inizio.Text))
        End With
        Inizio.Focus()
    ElseIf valida Then
        Inizio.Text = Val_Data
    End If
    ' Once a currency and a valid start date are present, an existing row for that pair is loaded:
    ' its id, end date and six-decimal rate. This way a later save updates that row rather than
    ' adding a second one.
    If IsNt(DCValute.Text) = False And IsNt(Inizio.Text) = False AndAlso IsDate(Inizio.Text) Then
            TblInput = "Select "
            TblInput = TblInput & " * from cambiinfoeuro"
            TblInput = TblInput & " where "
            TblInput = TblInput & " isoValuta = " & " '" & Replace(Trim(DCValute.Text), "'", "''") & "'"
            TblInput = TblInput & " and "
            ' The date is built from its year, month and day parts and read with CONVERT style
            ' 102, so the query does not depend on how the text box formats dates.
            TblInput = TblInput & " inizio = " & " CONVERT(DATETIME, '" & Year(CDate(Inizio.Text)) & "-" & Month(CDate(Inizio.Text)) & "-" & Day(CDate(Inizio.Text)) & "', 102)"
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                C_cambio = rrcd0.Fields.Item("IdAutonumber").Value
                Fine.Text = rrcd0.Fields.Item("Fine").Value
                Tasso.Text = FormatNumber(rrcd0.Fields.Item("Tasso").Value, 6)
            End If
            rrcd0.Close()
        End If
End Sub

Private Sub Tasso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter
    On Error Resume Next
    ' Reformats to six decimals on entry; non-numeric or empty text is left unchanged because
    ' errors are ignored.
    Tasso.Text = FormatNumber(Tasso.Text, 6)
    With Tasso
        Tasso.Select(0, Len(Tasso.Text))
    End With
End Sub

Private Sub Tasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    If KeyAscii = 13 Or KeyAscii = 9 Then
        eventArgs.Handled = True
        If IsNt(Tasso.Text) = False Then
            ImportoConVirgola = Tasso.Text
            ' The typed amount passes through ControllaVirgolaSei before being formatted to six
            ' decimals.
            ControllaVirgolaSei(ImportoConVirgola)
            Tasso.Text = FormatNumber(ImportoConVirgola, 6)

        End If
        ' A rate that is still not numeric stays selected and nothing is saved.
        If IsNumeric(Tasso.Text) = False Then
            With Tasso
                Tasso.Select(0, Len(Tasso.Text))
            End With
            Exit Sub
        End If
        Errore = False
        Salvataggio()
        ' After a successful save the fields are cleared and focus returns to the currency for the
        ' next entry.
        If Errore = False Then
            Salvataggio_dati = True
            Azzera()
            DCValute.Focus()
        End If
    End If
End Sub

''' <summary>
''' Copies the current grid row into the input fields by column name and records its id, so the next
''' save updates that row; empty cells leave their fields untouched.
''' </summary>
Private Sub Visualizza()


    If DataGrid1.CurrentRow Is Nothing Then Exit Sub
    If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) = False Then
        C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
    End If

    If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value) = False Then
        IsoValuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value
        IsoValuta = Trim(IsoValuta)
        DCValute.Text = IsoValuta
    Else   ' CASO DI UNA TABELLA VUOTA
        IsoValuta = ""
    End If
    If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value) = False Then
        Inizio.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value
    End If
    If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value) = False Then
        Fine.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value
    End If
    If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value) = False Then
        Tasso.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value, 6)
    End If
    Absolute_Position = DataGrid1.CurrentRow.Index
End Sub

''' <summary>
''' F12 resets the template and every existing row to height 19.
''' </summary>
Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
    On Error Resume Next
    If DataGrid1 Is Nothing Then Exit Sub
    If eventArgs.KeyCode = Windows.Forms.Keys.F12 Then
        DataGrid1.RowTemplate.Height = 19
        For Each r As DataGridViewRow In DataGrid1.Rows
            r.Height = 19
        Next

    Else

    End If
End Sub

Private Sub TraduciFormCambInfoEuro()
    On Error Resume Next
    ' Any language code other than EN, ES, PO or FR gets the Case Else labels.
    Select Case Id_LinguaClient
        Case "EN"
            Me.Label2.Text = "Currency"
            Me.Label25.Text = "InforEuro"
            Me.Label3.Text = "From"
            Me.Label4.Text = "To"
            Me.Label5.Text = "Rate"
        Case "ES"
            Me.Label2.Text = "Moeda"
            Me.Label25.Text = "InforEuro"
            Me.Label3.Text = "De"
            Me.Label4.Text = "Para"
            Me.Label5.Text = "Tarifa"
        Case "PO"
            Me.Label2.Text = "Divisa"
            Me.Label25.Text = "InforEuro"
            Me.Label3.Text = "De"
            Me.Label4.Text = "A"
            Me.Label5.Text = "Taxa"

        Case "FR"
            Me.Label2.Text = "Devise"
            Me.Label25.Text = "InforEuro"
            Me.Label3.Text = "Depuis"
            Me.Label4.Text = "À"
            Me.Label5.Text = "Taux"

        Case Else
            Me.Label2.Text = "Valuta"
            Me.Label25.Text = "InforEuro"
            Me.Label3.Text = "Da"
            Me.Label4.Text = "A"
            Me.Label5.Text = "Tasso"

    End Select

End Sub

End Class
