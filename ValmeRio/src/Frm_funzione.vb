''' <summary>
''' Maintains the records of the funzione table through a grid and one text box. On load the labels
''' are translated, then Ridimensiona fills the grid from the table, sorted by description, with the
''' id column hidden. Double-clicking a row copies its id into C_funzione and its description into
''' Text1 for editing. Pressing Enter or Tab in Text1 writes the text through an ADODB recordset,
''' either to the record with that id or as a new row, and then clears C_funzione and reloads the
''' grid. Command1 deletes the selected row by id and then reloads the grid, so the grid is rebuilt
''' after every change.
''' </summary>
Friend Class Frm_funzione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Id of the record picked for editing or deleting, taken from the grid's IdFunzione cell and
    ''' set back to 0 after each delete or save.
    ''' </summary>
    Dim C_funzione As Double

    Dim Command As New SqlClient.SqlCommand
    ' Stringa per export istruzione SQL
    Dim StringaExportDataGrid1 As String
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Without a current row there is nothing to delete.
        If Me.DataGrid1.CurrentRow Is Nothing Then Exit Sub
        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("IdFunzione").Value) = False Then
            C_funzione = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("IdFunzione").Value
            ' The id is joined into the SQL text as a number, and the grid is then reloaded so the
            ' deleted row disappears.
            EseguiSqlComm("delete from funzione where idfunzione = " & C_funzione)
            Me.Ridimensiona()
            ' From here on errors are passed over; the id column is hidden again and the
            ' description is widened to 400, wider than the 340 that Ridimensiona sets.
            On Error Resume Next
            Me.DataGrid1.Columns(0).Visible = False
            Me.DataGrid1.Columns(1).Width = 400
            C_funzione = 0
        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub DataGrid1_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If Me.DataGrid1.CurrentRow Is Nothing Then Exit Sub
        ' Only a row whose IdFunzione passes the IsNt check is loaded; focus then moves to Text1
        ' so that Enter or Tab saves the edited text.
        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("IdFunzione").Value) = False Then
            C_funzione = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("IdFunzione").Value
            Me.Text1.Text = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells("DescrizioneFunzione").Value
            Me.Text1.Focus()
        End If
    End Sub

    Private Sub Frm_funzione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormFrm_funzione()
        ' An error inside Ridimensiona is shown to the user, and the grid stays empty.
        Try
            Me.Ridimensiona()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the table each time it is called, on load and after each delete or
    ''' save.
    ''' </summary>
    Private Sub Ridimensiona()

        sql = "SELECT Idfunzione, Descrizionefunzione From funzione " _
               & " ORDER BY descrizionefunzione"

        Dim myDataTable_Reader As DataTable


        Apri_Cs()


        myDataTable_Reader = New DataTable
        Command = cs.CreateCommand

        Command.CommandText = sql

        StringaExportDataGrid1 = Command.CommandText


        myDataTable_Reader.Clear()
        ' All rows are read into the DataTable before the command is disposed and the connection
        ' closed, so the grid keeps no open reader.
        myDataTable_Reader.Load(Command.ExecuteReader)
        Command.Dispose()


        DataGrid1.InitializeLifetimeService()
        Dim MeDs As BindingSource = New BindingSource(myDataTable_Reader, Nothing)
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = MeDs

        If (DataGrid1.DataSource IsNot Nothing) Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header cell, which replaces the
                ' plain header.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid1.Refresh()
        ' Editing in the grid is turned off once binding is done; changes go through Text1 only.
        DataGrid1.ReadOnly = True
        ' Column 0 is Idfunzione, because of the order in the SELECT, so only the description
        ' stays visible.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 340

    End Sub


    Private Sub Frm_funzione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    Private Sub Text1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Enter
        Text1.SelectAll()
    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' 13 is Enter and 9 is Tab; any other key is typed normally.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' When Text1 passes the IsNt check, nothing is written.
            If IsNt(Me.Text1.Text) = True Then
                Exit Sub
            End If

            Try
            ' IsNt of C_funzione picks the path: one opens the record with that id for update, the
            ' other opens the whole table and adds a new row.
            If IsNt(C_funzione) = False Then
                TblInput = "select * from funzione where idfunzione = " & C_funzione
                rrcd1.Open(TblInput, Cn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockPessimistic)
                rrcd1.MoveFirst()

            Else


                TblInput = "select * from funzione "
                rrcd1.Open(TblInput, Cn, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockPessimistic)
                rrcd1.AddNew()

            End If

            With rrcd1

                .Fields("DescrizioneFunzione").Value = Me.Text1.Text

                .Update()

                .Close()
            End With
            Finally
                ' If an error left the recordset open, it is closed here so that the next save can
                ' open it again.
                If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd1.Close()
            End Try

            ' Input and id are cleared so the next entry starts from scratch, and then the grid is
            ' reloaded to show the change.
            Me.Text1.Text = ""

            C_funzione = 0
            Me.Ridimensiona()

        End If
    End Sub

    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        If e.KeyCode = Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        End If

    End Sub

    Private Sub TraduciFormFrm_funzione()
        On Error Resume Next

        ' The labels follow Id_LinguaClient, and any code not listed falls back to Italian.
        Select Case Id_LinguaClient

            Case "EN"
                Me.Label1.Text = "Description"
                Me.Label21.Text = "List of Positions"
            Case "ES" ' Spagnolo
                Me.Label1.Text = "Descripción"
                Me.Label21.Text = "Lista de funciones"
            Case "PO" ' portoghese 
                Me.Label1.Text = "Descrição"
                Me.Label21.Text = "Funções de lista"
            Case "FR" ' frances
                Me.Label1.Text = "Description"
                Me.Label21.Text = "Liste de fonctions"
            Case Else ' italiano
                Me.Label1.Text = "Descrizione"
                Me.Label21.Text = "Elenco funzioni"
        End Select

    End Sub
End Class
