''' <summary>
''' Lists Ri.Ba. receivable entries (ClientiRiba rows) that are not yet presented or have no issue
''' date, in a read-only grid with filterable column headers. On load it fills the contact combo,
''' then Ridimensiona builds and runs the query. Picking a contact, pressing Enter or Tab in the
''' combo or the number box, or entering the number box runs Ridimensiona again. Double-clicking a
''' row saves its scroll and row position and puts its ids in Id_Fornitore and Id_Debito; Command2
''' opens "RibaModificaModifica" only once Id_Fornitore is set, and the saved position is restored
''' on the next reload.
''' </summary>
Friend Class RibaModifica
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Replaced by a new DataTable on every reload, so any reference to an earlier instance goes
    ''' stale.
    ''' </summary>
    Public WithEvents Elenco As New DataTable
    Dim Command As New SqlClient.SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Index of the first visible row at the last double-click, restored by Ridimensiona after each
    ''' reload.
    ''' </summary>
    Dim PosStart1 As Double
    ''' <summary>
    ''' Index of the row that was current at the last double-click, selected again after each
    ''' reload.
    ''' </summary>
    Dim PosDgv1 As Double
    Dim DataDefinitiva As Date
    Dim C_Sede As Short
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Stores the chosen contact as the supplier filter and reloads the grid at once.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCContatti.SelectionChangeCommitted

        If DCContatti.SelectedValue Is Nothing Then Exit Sub

        Id_Fornitore = DCContatti.SelectedValue
        DCContatti.Text = DCContatti.GetItemText(DCContatti.SelectedItem)
        Ridimensiona()
    End Sub

    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCContatti.KeyPress
        ' 13 is Enter and 9 is Tab; either one reloads the grid with the text typed so far.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the database using the current supplier and invoice-number filters.
    ''' Because of On Error Resume Next, any failing line, such as a column index that does not
    ''' exist, is skipped and the method carries on.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        sql = "SELECT  "
        sql = sql & vbCrLf & " ClientiRiba.id,"
        ' With the left join, a row that has no matching contact gets NULL here, because SQL
        ' Server string + NULL gives NULL by default.
        sql = sql & vbCrLf & " mnemo + ' * ' + NomeSocietà as NomeSocietà,"
        sql = sql & vbCrLf & " ClientiRiba.NumeroFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataEmissione, "
        sql = sql & vbCrLf & " ClientiRiba.DataScadenza, "
        sql = sql & vbCrLf & " ClientiRiba.ImportoPagamento,"
        sql = sql & vbCrLf & " ClientiRiba.Note, ClientiRiba.IdFornitore,ClientiRiba.IdScadenziario"

        sql = sql & vbCrLf & " FROM ClientiRiba  "
        sql = sql & vbCrLf & " left JOIN contatti "
        sql = sql & vbCrLf & " ON ClientiRiba.IdFornitore = contatti.IdContatto"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (ClientiRiba.Presentata = 0 or ClientiRiba.DataEmissione is null)"

        ' The supplier id is written into the text, while the invoice number is bound as a
        ' parameter; the test here and the one before AddWithValue must stay the same.
        If Not IsNt(Id_Fornitore) Then
            sql = sql & vbCrLf & " and ClientiRiba.idfornitore = " & CStr(Id_Fornitore)
        End If

        If Not IsNt(Numero_Ricerca.Text) Then
            sql = sql & vbCrLf & " and NumeroFattura = @NumeroFattura"
        End If


        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " mnemo + ' * ' + NomeSocietà,"
        sql = sql & vbCrLf & " ClientiRiba.NumeroFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataEmissione, "
        sql = sql & vbCrLf & " ClientiRiba.DataScadenza, "
        sql = sql & vbCrLf & " ClientiRiba.ImportoPagamento,"
        sql = sql & vbCrLf & " ClientiRiba.IdFornitore"

        Apri_Cs()

        Elenco = New DataTable

        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        ' Adds the parameter only when the query text contains @NumeroFattura.
        If Not IsNt(Numero_Ricerca.Text) Then
            Command.Parameters.AddWithValue("@NumeroFattura", Numero_Ricerca.Text)
        End If
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource
        bs.DataSource = Elenco


        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each dgvc As DataGridViewColumn In DataGrid1.Columns

                ' Wraps each existing header cell so that the column gets an auto-filter
                ' drop-down.
                dgvc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvc.HeaderCell)
                dgvc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19


        ' The rows are already copied into Elenco, so the connection can be closed before the
        ' columns are styled.
        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).ReadOnly = True

        Next

        ' The column order follows the SELECT: 0 id, 1 name, 2 invoice number, 3 to 5 the three
        ' dates, 6 amount, 7 Note, 8 IdFornitore, 9 IdScadenziario.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 380

        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(2).HeaderText = "   Nr." & vbCrLf & " Fatt."
        DataGrid1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(3).HeaderText = " Data" & vbCrLf & " Fatt."
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(3).HeaderText = " Data" & vbCrLf & " Fatt."
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Columns 3, 4 and 5 are the invoice, issue and due dates.
        For i = 3 To 5
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).Visible = True
        Next

        DataGrid1.Columns(6).Width = 120
        DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Shows amounts with thousands grouping and two decimals, for example 1234.5 as 1,234.50
        ' in the current culture's separators.
        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"

        ' With 10 columns this hides columns 8 and 9, the two ids, while Note stays visible; the
        ' double-click handler still reads their cells by name.
        For i = DataGrid1.Columns.Count - 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next


        On Error Resume Next

        ' Scrolls back to where the user was; on an empty grid these lines fail and are skipped.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            ' Selects again the row that was last double-clicked.
            DataGrid1.Rows(PosDgv1).Selected = True
        End If


        TraduciFormDataGrid_RibaModifica()
    End Sub

    ''' <summary>
    ''' Needs a supplier, set from the combo or by double-clicking a row.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Id_Fornitore) Then Exit Sub
        LoadForm("RibaModificaModifica", True)


    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next

        If IsNt(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If
        ' Keeps the view position so that the next Ridimensiona can restore it.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' Reads the hidden id cells by column name, so the SQL aliases IdFornitore and
        ' IdScadenziario must not change.
        Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value
        Id_Debito = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdScadenziario").Value

    End Sub
    ''' <summary>
    ''' Resets the transaction counter and the movement count shown on the form to zero.
    ''' </summary>
    Private Sub CreaTemp1()

        N_transizione = 0
        Nrmov.Text = 0

    End Sub

    ''' <summary>
    ''' Order matters: labels are translated, counters reset and the combo filled before the first
    ''' grid load.
    ''' </summary>
    Private Sub RibaModifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormRibaModifica()

        CreaTemp1()

        sql = "Select "
        sql = sql & vbCrLf & " IDcontatto"
        sql = sql & vbCrLf & ", NomeSocietà as NomeSocietà"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " clientiriba"
        ' The inner join with GROUP BY lists each contact once, and only contacts with at least
        ' one ClientiRiba row.
        sql = sql & vbCrLf & " inner join contatti on clientiriba.idfornitore = contatti.idcontatto"
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " IDcontatto"
        sql = sql & vbCrLf & ", NomeSocietà"
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " NomeSocietà"

        CaricaCB(Me.DCContatti, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        On Error Resume Next
        Me.Ridimensiona()
    End Sub
    Private Sub RibaModifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Back_Form()


    End Sub
    ''' <summary>
    ''' Entering the box reloads the grid and disables Command2, then selects all the text so that
    ''' typing replaces it.
    ''' </summary>
    Private Sub Numero_Ricerca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numero_Ricerca.Enter
        On Error Resume Next
        With Numero_Ricerca
            Ridimensiona()
            Command2.Enabled = False

            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Numero_Ricerca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numero_Ricerca.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            Ridimensiona()
        End If
        ' Writes the key back unchanged; only a NUL character is marked handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        If e.KeyCode = Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub

    ''' <summary>
    ''' Sets two labels from Id_LinguaClient; any code not listed falls back to the Italian text.
    ''' </summary>
    Private Sub TraduciFormRibaModifica()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Cliente.Text = "Debitor"

                Label21.Text = "Portfolio Ri.Ba."

            Case "ES"
                Cliente.Text = "Cliente"

                Label21.Text = "Ri.Ba. Monedero"

            Case "PO"
                Cliente.Text = "Cliente"

                Label21.Text = "Wallet Ri.Ba."
            Case "FR"
                Cliente.Text = "Client"

                Label21.Text = "Porte-monnaie Ri.Ba."

            Case Else
                Cliente.Text = "Cliente"
                Label21.Text = "Portafoglio  Ri.Ba."

        End Select

    End Sub
End Class
