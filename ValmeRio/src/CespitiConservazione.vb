''' <summary>
''' Maintains the list of asset preservation states, each a CespitiConservazione row with an ID and
''' a description, through a grid and one text box. Double-clicking a grid row loads its ID into
''' C_tipo and its text into tipo; pressing Enter in tipo calls Salvataggio, which inserts or
''' updates; Command1 deletes the loaded row. After each change, Ridimensiona reloads the grid and
''' uses PosStart1 and PosDgv1 to restore the previous scroll position and selection. Azzera clears
''' tipo and sets C_tipo to 0, which leads the next save down the insert path.
''' </summary>
Friend Class CespitiConservazione
    ''' <summary>
    ''' ID of the row being edited; Load and Azzera set it to 0, and Salvataggio fills it with the
    ''' new ID on insert.
    ''' </summary>
    Private C_tipo As Double
    Dim Command As New SqlClient.SqlCommand
    Dim PosStart1 As Double 'Let you know shift
    Dim PosDgv1 As Double 'DataGrid posizione
    Dim StringaExportDataGrid1 As String 'For export

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If Not IsNt(C_tipo) Then
            If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                ' Any SQL error from here on is ignored, so a refused delete leaves the row in
                ' place without a message.
                On Error Resume Next
                ' This first removes the picked row if its description does not sort after '0'.
                sql = "delete from CespitiConservazione  where ID=" & C_tipo & " and not Descrizione > '0'"
                EseguiSqlComm(sql)
                ' This delete also requires that no Cespiti or CespitiAmmortamenti row points to
                ' this ID through idconservazione, so a state still in use is kept.
                sql = "delete  from CespitiConservazione  where ID=" & C_tipo

                sql = sql & vbCrLf & " and not exists (select ID from "
                sql = sql & vbCrLf & " Cespiti  "
                sql = sql & vbCrLf & " where CespitiConservazione.ID= Cespiti.idconservazione )"

                sql = sql & vbCrLf & " and not exists (select ID from "
                sql = sql & vbCrLf & " CespitiAmmortamenti  "
                sql = sql & vbCrLf & " where CespitiConservazione.ID= CespitiAmmortamenti.idconservazione )"

                EseguiSqlComm(sql)
                Call Azzera()

                Call Ridimensiona()

                On Error Resume Next
                DataGrid1.Rows(0).Selected = False

                ' Restores the grid position saved at the last double-click or save, so the list
                ' does not jump back to the top.
                If Not IsNt(PosDgv1) Then
                    DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
                    DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
                    DataGrid1.Rows(0).Selected = False
                    DataGrid1.Rows(PosDgv1).Selected = True
                End If

            Else
                Exit Sub

            End If
        End If

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()

    End Sub

    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        ' Stops when IsNt reports the grid has no rows, before CurrentRow is read.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        ' Saves the top visible row and the current row, which Ridimensiona uses after the grid is
        ' reloaded.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsNt(DataGrid1.Rows.Count) Then
            ' Loads the row into edit mode: a later save updates this ID instead of inserting a
            ' new row.
            C_tipo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("id").Value
            tipo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("descrizione").Value
            tipo.Focus()
        End If
    End Sub


    Private Sub CespitiConservazione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormCespitiConservazione()
        On Error Resume Next
        Call Ridimensiona()

        ' Starts in insert mode.
        C_tipo = 0
        On Error Resume Next
    End Sub

    Private Sub Salvataggio()
        ' When IsNt rejects the text, Errore stays True, so tipo_KeyPress does not clear the
        ' field.
        If IsNt(tipo.Text) Then
            Errore = True
            tipo.Focus()
            Exit Sub
        End If

        ' When F_DoubleString returns True for this description and ID, the user is warned and
        ' nothing is written.
        If F_DoubleString("CespitiConservazione", "Descrizione", "id", tipo.Text, C_tipo) Then
            MsgBox(S_WarnDescription)
            Errore = True
            Exit Sub
        End If

        ' CespitiConservazione
        If IsNt(C_tipo) Then
            With rrcd1
                ' The new ID is one more than the current maximum, for example 8 when the highest
                ' ID is 7. An empty table, or a null maximum, gives 1.
                .Open("select max(id) as Id from CespitiConservazione", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    C_tipo = 1
                Else
                    If IsNt(.Fields("id").Value) Then
                        C_tipo = 1
                    Else
                        C_tipo = .Fields("id").Value + 1
                    End If
                End If
                .Close()
            End With

            sql = "select * from CespitiConservazione "
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields("id").Value = C_tipo
        Else
            ' Update path: opens the single row with the loaded ID and moves to it before the
            ' description is overwritten.
            sql = "select * from CespitiConservazione  where id=" & C_tipo
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        rrcd1.Fields("descrizione").Value = tipo.Text


        rrcd1.Update()

        Close_rrcd()
        On Error Resume Next
        ' Saves the grid position before the reload, so the same row stays in view.
        If Not IsNt(DataGrid1.Rows.Count) Then
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

            PosDgv1 = DataGrid1.CurrentRow.Index

        End If
        Call Ridimensiona()

    End Sub

    Private Sub CespitiConservazione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()

    End Sub

    Private Sub Tipo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tipo.Enter
        With tipo
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub tipo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles tipo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter saves a non-empty description after passing it through Apostrofo. The field is
        ' cleared only when Salvataggio left Errore False.
        If KeyAscii = 13 Then  ' premuto Invio
            If Not IsNt(tipo.Text) Then

                tipo.Text = Apostrofo(tipo.Text)
                Errore = False

                Call Salvataggio()
                If Not Errore Then
                    Call Azzera()
                    tipo.Focus()
                End If
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Azzera()
        tipo.Text = ""

        C_tipo = 0
    End Sub

    Private Sub Ridimensiona()
        On Error Resume Next
        ' Reads every row, sorted by description, through a separate connection (cs) rather than
        ' the ADODB connection used for saving.
        sql = "SELECT * FROM CespitiConservazione order by Descrizione"
        Apri_Cs()
        Dim ds1 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' Keeps the query text for export of the grid contents.
        StringaExportDataGrid1 = Command.CommandText
        ds1.Clear()
        ds1.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim _bs1 As New BindingSource(ds1, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = _bs1
        If Not DataGrid1.DataSource Is Nothing Then
            ' Gives each column a header cell that offers auto-filtering and sets a fixed
            ' 10.2-pixel font.
            For Each Column As DataGridViewColumn In DataGrid1.Columns
                Column.HeaderCell = _
                  New DataGridViewAutoFilterColumnHeaderCell(Column.HeaderCell)

                Column.DefaultCellStyle.Font = _
                  New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Call Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' Shows only the second column, 500 wide. The first column and any column after the second
        ' are hidden.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 500
        For i = 2 To DataGrid1.ColumnCount - 1
            DataGrid1.Columns(i).Visible = False
        Next
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' After a reload, scrolls back to PosStart1 and reselects row PosDgv1, so the edited row
        ' stays in view.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    Private Sub DataGrid1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 resets every row, and the template for new rows, to the default 19-pixel height.
        If e.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub

    Private Sub TraduciFormCespitiConservazione()
        On Error Resume Next
        ' Select Case 
        Select Case Id_LinguaClient
            Case "EN"
                Label21.Text = "Fixed Assets - operational conditions"
                Exit Sub
            Case "ES"
                Label21.Text = "Activos Fijos - Estado de conservación"
                Exit Sub
            Case "PO"
                Label21.Text = "Imobilizado - Estado conservação "
                Exit Sub
            Case "FR"
                Label21.Text = "Immobilisations - l'État de conservation"
                Exit Sub

        End Select

        Label21.Text = "Cespiti - Stato conservazione"

    End Sub

End Class
