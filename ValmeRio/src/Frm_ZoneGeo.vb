' Lets the user keep a list of geographic zone descriptions. Loading translates the labels and
' calls Ridimensiona, which deletes blank rows and fills a read-only grid from the table.
' Double-clicking a row puts its IdAutonumber in C_Autonumber and its description in Text1. Enter
' or Tab in Text1 then writes the text through the ADODB recordset rrcd1: it updates the chosen
' row or adds a new one, clears the field and reloads the grid. C_Autonumber is the only state
' that links the grid selection to the save.
Imports ADODB
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Partial Friend Class Frm_ZoneGeo
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Id of the row chosen in the grid. The KeyPress handler updates that row when IsNt reports it
    ''' as set, and adds a new row otherwise.
    ''' </summary>
    Private C_Autonumber As Double
    Dim Command As New SqlCommand
    Dim StringaExportDataGrid1 As String
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Me.Close()

    End Sub

    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If DataGrid1.CurrentRow Is Nothing Then
            Exit Sub
        End If

        ' Rows whose id cell IsNt flags are ignored, so C_Autonumber and Text1 keep their earlier
        ' values.
        If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) = True Then
            Exit Sub
        End If


        C_Autonumber = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value

        Text1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Descrizione").Value
        Text1.Focus()
    End Sub

    Private Sub Frm_ZoneGeo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormFrm_ZoneGeo()

        Try
            Call Ridimensiona()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' On a load failure, the message is shown and the SqlClient connection and command are
            ' closed.
            Call Cs_close(cs, Command)
        End Try
    End Sub
    Private Sub Frm_ZoneGeo_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next

        ' Errors raised by Back_Form are ignored, so they never stop the form from closing.
        Call Back_Form()

    End Sub
    Private Sub Text1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Enter
        Text1.SelectAll()
    End Sub
    Private Sub Text1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' 13 is the Enter key and 9 is the Tab key. Either one saves the text.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' Empty text skips the whole save, so no blank row is written.
            If IsNothing.IsNt(Text1.Text) = True Then
                GoTo EnterLoc
            End If

            If IsNothing.IsNt(C_Autonumber) = False Then
                ' The id is joined into the SQL text as text. For example, 42 gives "... where
                ' idautonumber = 42".
                TblInput = "select * from ZoneGeografiche where idautonumber = " + CStr(C_Autonumber)
                ' rrcd1 is opened for each save and closed after Update, so it must be closed
                ' before this call.
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockPessimistic)
                rrcd1.MoveFirst()
            Else
                TblInput = "select * from ZoneGeografiche "
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockPessimistic)
                rrcd1.AddNew()
            End If

            With rrcd1
                .Fields("Descrizione").Value = Trim(Text1.Text)
                .Update()
                .Close()
            End With
            ' Resetting the field and id stops the next Enter from overwriting the same row. The
            ' reload shows the change in sorted order.
            Text1.Text = ""
            C_Autonumber = 0
            Call Ridimensiona()
        End If
EnterLoc:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Ridimensiona()
        Call Apri_Cs()
        ' Must run before the comparison delete, because NULL > '' is unknown, so NOT of it never
        ' matches and NULL rows would survive that statement.
        cn.Execute("delete from ZoneGeografiche where descrizione is null")
        ' Deletes every description that does not sort after '': empty strings and blanks.
        cn.Execute("delete from ZoneGeografiche where not descrizione > ''")
        Dim progetti As DataTable = New DataTable()
        ' The read goes through cs with SqlClient, while the writes go through the ADODB
        ' connection cn.
        Command = cs.CreateCommand()
        Command.CommandText = "Select * from ZoneGeografiche order by descrizione"
        StringaExportDataGrid1 = Command.CommandText
        progetti.Clear()
        Dim dataReader = Command.ExecuteReader()
        progetti.Load(dataReader)

        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bindSource As BindingSource
        bindSource = New BindingSource(progetti, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bindSource
        If Not DataGrid1.DataSource Is Nothing Then

            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter cell that takes the old cell as
                ' its argument.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        ' The connection is closed here. The grid keeps working because the DataTable already
        ' holds the rows.
        Call Cs_close(cs, Command)
        DataGrid1.Refresh()
        DataGrid1.ReadOnly = True
        ' Errors are ignored from here on, so a grid with fewer columns does not fail on the index
        ' calls. The first column is hidden.
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 280
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        ' F12 sets every existing row back to the same 19-pixel height that Ridimensiona gives the
        ' row template.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub
    Private Sub TraduciFormFrm_ZoneGeo()

        On Error Resume Next

        ' The labels are changed only when IsLd reports this form as loaded. Any language code not
        ' listed keeps the Italian text.
        If IsLd("Frm_ZoneGeo") = False Then
            Exit Sub
        End If
        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Description"

                Label21.Text = "List Geographical Areas"

            Case "ES"

                Label1.Text = "Descripción"

                Label21.Text = "Enumere Zona geográfica"

            Case "PO"

                Label1.Text = "Descrição"

                Label21.Text = "Lista de zona geográfica"

            Case "FR"

                Label1.Text = "Description"

                Label21.Text = "Inscrivez Zone géographique"


            Case Else

                Label1.Text = "Descrizione"

                Label21.Text = "Elenco Zone Geografiche"

        End Select

    End Sub

End Class
