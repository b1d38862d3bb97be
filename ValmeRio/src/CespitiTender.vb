' Maintains CespitiProceduraAcquisti rows, each tying a financier and a CespitiTipoBene type to a
' description and a Minimo–Massimo amount range, through two combo boxes, three text boxes and a
' grid. Ridimensiona reloads the grid after load and after every change, filtered by the financier
' box text. Double-clicking a row copies it into the editor and sets C_tipo, which decides whether
' Salvataggio updates that row or inserts a new one, and which row Command1 deletes. Input moves
' tipo → Minimo → Massimo, and Enter or Tab in Massimo with a numeric value saves. Command2 copies
' the 'ONG' type 1 series onto the chosen financier and type.
Imports ADODB

Friend Class CespitiTender
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Id of the row loaded by a double-click, or 0 after Azzera and Load; the value Salvataggio
    ''' and Command1 act on.
    ''' </summary>
    Dim C_tipo As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Scroll position and selected row index saved by the double-click, so Ridimensiona can scroll
    ''' and select the same place after reloading.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Financier taken from the combo selection or the double-clicked row; it gates the grid
    ''' refresh on Enter.
    ''' </summary>
    Dim C_finanziatore As String
    ''' <summary>
    ''' CespitiTipoBene ID for the row being edited; CaricaDcTipoAcq sets it to 0 when IsNt rejects
    ''' it.
    ''' </summary>
    Dim C_TipoAcq As Double

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Only acts after a row has been double-clicked, since Azzera and Load reset C_tipo to 0.
        If Not IsNt(C_tipo) Then
            If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
inizio:
            ' Any error jumps to errori, which shows the message and reloads the grid; a delete that
            ' already ran stays done.
            On Error GoTo errori
            ' This runs before the selected row is deleted and removes it first when its description
            ' does not sort after '0'.
            sql = "delete from CespitiProceduraAcquisti  where ID=" & C_tipo & " and not Descrizione > '0'"
            EseguiSqlComm(sql)

            sql = "delete  from CespitiProceduraAcquisti  where ID=" & C_tipo
            EseguiSqlComm(sql)

            ' Clearing C_tipo here stops a later save from updating the id that was just deleted.
            Azzera()
            Ridimensiona()
        End If
        Exit Sub
errori:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' On failure the grid is reloaded but the editor keeps its values and C_tipo.
        Ridimensiona()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Needs both a financier and a type; copying the 'ONG' type 1 series onto 'ONG' type 1
        ' itself is skipped.
        If IsNt(DCFinanziatore.Text) Then Exit Sub
        If IsNt(C_TipoAcq) Then Exit Sub
        If C_TipoAcq = 1 And DCFinanziatore.Text = "ONG" Then Exit Sub
        On Error GoTo errori
        With rrcd1
            ' rrcd1 is opened on the whole table so AddNew can append; rrcd2 is the source series,
            ' read in order of Minimo.
            .Open("CespitiProceduraAcquisti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd2.Open("select * from CespitiProceduraAcquisti where finanziatore like 'ONG' and idtipo = 1 order by minimo", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not rrcd2.EOF
                ' Each new id is max(id)+1, read again on every pass because the previous row has
                ' already been written by Update. With max 41 and three source rows, the copies
                ' get 42, 43 and 44; an empty table starts at 1.
                rrcd3.Open("select max(id) as Id from CespitiProceduraAcquisti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd3.EOF Then
                    C_tipo = 1
                Else
                    If IsNt(.Fields.Item("id").Value) Then
                        C_tipo = 1
                    Else
                        C_tipo = rrcd3.Fields.Item("id").Value + 1
                    End If
                End If
                rrcd3.Close()
                .AddNew()
                .Fields.Item("id").Value = C_tipo
                ' The financier name is cut to its first 20 characters, as in Salvataggio.
                .Fields.Item("finanziatore").Value = Microsoft.VisualBasic.Left(DCFinanziatore.Text, 20)
                .Fields.Item("IdTipo").Value = C_TipoAcq
                .Fields.Item("descrizione").Value = rrcd2.Fields.Item("descrizione").Value
                .Fields.Item("Minimo").Value = rrcd2.Fields.Item("Minimo").Value
                .Fields.Item("Massimo").Value = rrcd2.Fields.Item("Massimo").Value
                .Update()
                rrcd2.MoveNext()
            Loop
        End With
        Close_rrcd()
        ' C_tipo still holds the last copied id here, so Azzera is needed to keep the next save
        ' from editing that copy.
        Azzera()
        Ridimensiona()
        Exit Sub
errori:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' A pending AddNew is dropped before the recordsets are closed; rows already updated stay
        ' in the table.
        If rrcd1.State <> ObjectStateEnum.adStateClosed AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        Azzera()
        Ridimensiona()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub

    ''' <summary>
    ''' Loads the clicked row into the editor. Any error, such as no current row, ends the handler
    ''' without a message.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error GoTo errori
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If Not IsNt(DataGrid1.Rows.Count) Then
            ' Setting C_tipo here makes the next Salvataggio update this row instead of inserting.
            C_tipo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
            C_finanziatore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("finanziatore").Value
            C_TipoAcq = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTipo").Value
            DCFinanziatore.Text = C_finanziatore
            ' The type box shows the description looked up by ID, not the grid's Tipo column.
            DCTipoAcq.Text = CaricaValore("CespitiTipoBene", "Descrizione", "ID", C_TipoAcq)
            tipo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value
            ' Amounts are shown with two decimals, the same format the Minimo and Massimo handlers
            ' write.
            Minimo.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Minimo").Value, 2)
            Massimo.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Massimo").Value, 2)
            tipo.Focus()
        End If
        Exit Sub
errori:
    End Sub

    Private Sub DcFinanziatore_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCFinanziatore.SelectionChangeCommitted
        If DCFinanziatore.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Value and display member are both Finanziatore, so the selected value is the name
        ' itself.
        C_finanziatore = DCFinanziatore.SelectedValue
        DCFinanziatore.Text = DCFinanziatore.GetItemText(DCFinanziatore.SelectedItem)
        If Not IsNt(C_finanziatore) Then
            ' Refreshes the grid, which filters on DCFinanziatore.Text, just set from the selected
            ' item.
            Ridimensiona()
            DCTipoAcq.Focus()
        End If
    End Sub

    Private Sub CaricaDcAdoFinanziatore()
        ' GROUP BY gives one entry per financier name, sorted alphabetically.
        sql = "SELECT Finanziatore FROM finanziatore group by finanziatore order by finanziatore"
        CaricaCB(DCFinanziatore, sql, "Finanziatore", "Finanziatore")
        On Error Resume Next
        ' Restores the previously chosen financier; an error here is ignored.
        DCFinanziatore.Text = C_finanziatore
    End Sub

    Private Sub DcFinanziatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCFinanziatore.Enter
        ' Each Enter handler of this form selects the whole text, so typing replaces the old
        ' value.
        With DCFinanziatore
            DCFinanziatore.Select(0, Len(DCFinanziatore.Text))
        End With
    End Sub

    Private Sub DcFinanziatore_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCFinanziatore.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter refreshes the grid only when a financier has been chosen, though the filter
            ' itself reads the box text.
            If Not IsNt(C_finanziatore) Then
                Ridimensiona()
                DCTipoAcq.Focus()
            End If
        End If
    End Sub

    Private Sub CaricaDcTipoAcq()
        ' The type is set to 0 so the lookup below always gets a number.
        If IsNt(C_TipoAcq) Then C_TipoAcq = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiTipoBene "
        sql = sql & vbCrLf & " ORDER BY Descrizione"
        ' Display member Descrizione, value member ID, so SelectedValue yields the CespitiTipoBene
        ' ID.
        CaricaCB(DCTipoAcq, sql, "Descrizione", "ID")
        On Error Resume Next
        DCTipoAcq.Text = CaricaValore("CespitiTipoBene", "Descrizione", "ID", C_TipoAcq)
    End Sub

    Private Sub DcTipoAcq_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCTipoAcq.SelectionChangeCommitted
        If DCTipoAcq.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected ID becomes the type used by Salvataggio and Command2.
        C_TipoAcq = DCTipoAcq.SelectedValue
        DCTipoAcq.Text = DCTipoAcq.GetItemText(DCTipoAcq.SelectedItem)
        If Not IsNt(C_TipoAcq) Then tipo.Focus()
    End Sub

    Private Sub DcTipoAcq_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCTipoAcq.Enter
        With DCTipoAcq
            DCTipoAcq.Select(0, Len(DCTipoAcq.Text))
        End With
    End Sub

    Private Sub DcTipoAcq_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCTipoAcq.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_TipoAcq) Then
                ' Rewrites the box with the description stored for C_TipoAcq, replacing whatever
                ' was typed.
                DCTipoAcq.Text = CaricaValore("CespitiTipoBene", "Descrizione", "ID", C_TipoAcq)
                tipo.Focus()
            End If
        End If
    End Sub

    Private Sub CespitiTender_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Each step runs even if an earlier one fails. The combos are filled before Ridimensiona
        ' because the grid filter reads the financier box text.
        On Error Resume Next
        TraduciFormCespitiTender()
        CaricaDcTipoAcq()
        CaricaDcAdoFinanziatore()
        Ridimensiona()
        On Error Resume Next
        ' Starting at 0 makes the first save an insert.
        C_tipo = 0
    End Sub

    ''' <summary>
    ''' Writes the editor to CespitiProceduraAcquisti. It sets Errore instead of returning a value;
    ''' Massimo_KeyPress clears Errore before the call and resets the editor only when it stays
    ''' False.
    ''' </summary>
    Private Sub Salvataggio()
        ' Description, Massimo and type are required, and focus goes to the first one missing.
        ' Minimo is not checked; Azzera leaves it at 0,00.
        If IsNt(tipo.Text) Then
            Errore = True
            tipo.Focus()
            Exit Sub
        End If
        If IsNt(Massimo.Text) Then
            Errore = True
            Massimo.Focus()
            Exit Sub
        End If
        If IsNt(C_TipoAcq) Then
            Errore = True
            DCTipoAcq.Focus()
            Exit Sub
        End If

        ' A match reported by F_DoubleString for this description, excluding the current C_tipo,
        ' blocks the save with a warning.
        If F_DoubleString("CespitiConservazione", "Descrizione", "id", tipo.Text, C_tipo & "") Then
            MsgBox(S_WarnDescription, MsgBoxStyle.OkOnly)
            Errore = True
            Exit Sub
        End If

        ' Nuovo records whether this is an insert before C_tipo receives the new id, so the error
        ' path can undo that id.
        Dim Nuovo As Boolean = IsNt(C_tipo)
        On Error GoTo errori
        If IsNt(C_tipo) Then
            With rrcd1
                ' The new id is max(id)+1: with max 41 the row gets 42, and an empty table or a
                ' null max gives 1.
                .Open("select max(id) as Id from CespitiProceduraAcquisti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    C_tipo = 1
                Else
                    If IsNt(.Fields.Item("id").Value) Then
                        C_tipo = 1
                    Else
                        C_tipo = .Fields.Item("id").Value + 1
                    End If
                End If
                .Close()
            End With
            sql = "select * from CespitiProceduraAcquisti "
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields.Item("id").Value = C_tipo
        Else
            sql = "select * from CespitiProceduraAcquisti  where id=" & C_tipo
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The edit path expects the row to still exist; if it was deleted meanwhile, MoveFirst
            ' raises an error and the handler below runs.
            rrcd1.MoveFirst()
        End If
        rrcd1.Fields.Item("finanziatore").Value = Microsoft.VisualBasic.Left(DCFinanziatore.Text, 20)
        rrcd1.Fields.Item("IdTipo").Value = C_TipoAcq
        rrcd1.Fields.Item("descrizione").Value = tipo.Text
        ' The formatted text of the boxes is assigned straight to the amount fields.
        rrcd1.Fields.Item("Minimo").Value = Minimo.Text
        rrcd1.Fields.Item("Massimo").Value = Massimo.Text
        rrcd1.Update()
        Close_rrcd()
        On Error Resume Next
        Ridimensiona()
        Exit Sub
errori:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        If rrcd1.State <> ObjectStateEnum.adStateClosed AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        ' After a failed insert C_tipo goes back to 0, so a retry inserts again instead of editing
        ' an id that was never written.
        If Nuovo Then C_tipo = 0
        Errore = True
    End Sub

    Private Sub CespitiTender_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    Private Sub Minimo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Minimo.Enter
        With Minimo
            Minimo.Select(0, Len(Minimo.Text))
        End With
    End Sub

    Private Sub Minimo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Minimo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) normalizes the amount to two decimals, or to 0,00 when it is not
        ' numeric, then moves to Massimo.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Minimo.Text) Then
                ImportoConVirgola = Minimo.Text
                ControllaVirgola(ImportoConVirgola)
                Minimo.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Minimo.Text = FormatNumber(0, 2)
            End If
            Massimo.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Massimo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Massimo.Enter
        With Massimo
            Massimo.Select(0, Len(Massimo.Text))
        End With
    End Sub

    Private Sub Massimo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Massimo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab with a numeric value formats it and saves. After a successful save the
        ' editor is cleared, the grid reloaded and focus returned to tipo. A non-numeric value
        ' becomes 0,00 and nothing is saved.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Massimo.Text) Then
                ImportoConVirgola = Massimo.Text
                ControllaVirgola(ImportoConVirgola)
                Massimo.Text = FormatNumber(ImportoConVirgola, 2)
                Errore = False
                Salvataggio()
                If Not Errore Then
                    Azzera()
                    Ridimensiona()
                    tipo.Focus()
                End If
            Else
                Massimo.Text = FormatNumber(0, 2)
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Tipo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tipo.Enter
        With tipo
            tipo.Select(0, Len(tipo.Text))
        End With
    End Sub

    Private Sub tipo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles tipo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter with an empty description does nothing. Otherwise the text goes through Apostrofo
        ' before focus moves to Minimo.
        If KeyAscii = 13 Then
            If IsNt(tipo.Text) Then Exit Sub
            tipo.Text = Apostrofo(tipo.Text)
            Minimo.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Resets the editor; C_tipo = 0 makes the next save an insert.
    ''' </summary>
    Private Sub Azzera()
        tipo.Text = ""
        C_tipo = 0
        Minimo.Text = "0,00"
        Massimo.Text = "0,00"
    End Sub

    ''' <summary>
    ''' Reloads the grid from CespitiProceduraAcquisti joined to CespitiTipoBene. The inner join
    ''' leaves out rows whose IdTipo has no match.
    ''' </summary>
    Private Sub Ridimensiona()

        sql = "SELECT  "
        sql = sql & vbCrLf & " CPA.id "
        sql = sql & vbCrLf & " ,CPA.Finanziatore"

        sql = sql & vbCrLf & " ,CespitiTipoBene.Descrizione as Tipo"

        sql = sql & vbCrLf & " ,CPA.Descrizione as Descrizione"
        sql = sql & vbCrLf & " ,CPA.Minimo"
        sql = sql & vbCrLf & " ,CPA.Massimo"
        sql = sql & vbCrLf & " ,CPA.IdTipo"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CespitiProceduraAcquisti CPA "
        sql = sql & vbCrLf & " INNER JOIN  CespitiTipoBene ON CPA.IdTipo = CespitiTipoBene.ID"

        ' The financier filter is passed as a parameter with LIKE, so wildcards typed in the box
        ' take effect.
        If Not IsNt(DCFinanziatore.Text) Then
            sql = sql & vbCrLf & " where finanziatore like @finanziatore"
        End If

        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " CPA.Finanziatore"
        sql = sql & vbCrLf & " ,CespitiTipoBene.Descrizione"
        sql = sql & vbCrLf & " ,CPA.Minimo"
        sql = sql & vbCrLf & " ,CPA.Massimo"
        sql = sql & vbCrLf & " ,CPA.Descrizione "


        ' From here on, failing steps are skipped, so an empty or short result still reaches the
        ' layout code.
        On Error Resume Next

        Apri_Cs()
        Dim dt1 As New DataTable
        Dim bs1 As BindingSource
        Command = cs.CreateCommand()
        Command.CommandText = sql
        If Not IsNt(DCFinanziatore.Text) Then
            Command.Parameters.AddWithValue("@finanziatore", DCFinanziatore.Text)
        End If
        ' Keeps the command text, which holds the @finanziatore placeholder, not its value.
        StringaExportDataGrid1 = Command.CommandText
        dt1.Clear()
        dt1.Load(Command.ExecuteReader)
        Command.Dispose()
        'carica la grid
        DataGrid1.InitializeLifetimeService()
        bs1 = New BindingSource(dt1, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs1
        If Not DataGrid1.DataSource Is Nothing Then
            Dim dc As DataGridViewColumn
            ' Every column gets an auto-filter header cell and a 10.2-pixel font.
            For Each dc In DataGrid1.Columns
                dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
                dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", CSng(10.2), GraphicsUnit.Pixel)
            Next dc
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Indexes follow the SELECT order: 0 id and 6 IdTipo are hidden, 1 Finanziatore, 2 Tipo, 3
        ' Descrizione, 4 Minimo and 5 Massimo; the two amounts are right-aligned.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(3).Width = 300
        DataGrid1.Columns(4).Width = 100
        DataGrid1.Columns(5).Width = 100
        DataGrid1.Columns(6).Visible = False

        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll position and selection saved by the last double-click; indexes
        ' beyond the new row count fail silently.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        Select Case eventArgs.KeyCode
            Case Windows.Forms.Keys.F12
                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            Case Else
        End Select
    End Sub

    Private Sub TraduciFormCespitiTender()

        On Error Resume Next

        ' Captions depend on Id_LinguaClient; any other code falls to the last branch.
        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "DUB SERIES"
                Label1.Text = "And"
                Label14.Text = "Donor"
                Label2.Text = "Kind of purchase"
                Label21.Text = "Fixed Assets - Purchase Procedure"
                Label3.Text = "Amounts in € between"
            Case "ES"
                Command2.Text = "Doblar SERIE"
                Label1.Text = "Y"
                Label14.Text = "Donante"
                Label2.Text = "Compra Tipo"
                Label21.Text = "Activos fijos - Procedimiento de Compra"
                Label3.Text = "Importes en millones de € entre"
            Case "PO"
                Command2.Text = "DOBLE SÉRIE"
                Label1.Text = "E"
                Label14.Text = "Financista"
                Label2.Text = "Tipo de Compra"
                Label21.Text = "Imobilizado - Procedimentos de compra"
                Label3.Text = "Valores em € entre"
            Case "FR"
                Command2.Text = "DOUBLE SÉRIE"
                Label1.Text = "Et"
                Label14.Text = "Financier"
                Label2.Text = "Type d'achat"
                Label21.Text = "Immobilisations - Procédures achat"
                Label3.Text = "Montants en € entre"
            Case Else
                Command2.Text = "DUPLICA SERIE"
                Label1.Text = "E"
                Label14.Text = "Finanziatore"
                Label2.Text = "Tipo Acquisto"
                Label21.Text = "Cespiti - Procedure acquisto"
                Label3.Text = "Importi in € compresi tra"
        End Select
    End Sub
End Class
