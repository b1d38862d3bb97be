' Shows the rows of table settori in a grid and lets the user add or rename one through the tipo
' box. Double-clicking a row loads its id and text into the editor; leaving tipo calls
' Salvataggio, which inserts or updates the row, reloads the grid through Ridimensiona, and on
' success Azzera clears the editor. Id_settore decides between insert and update. PosStart1 and
' PosDgv1 carry the scroll and selection across reloads, and ApriDbSede.Errore reports a failed
' save back to tipo_Leave.
Option Strict Off
Option Explicit On
Friend Class Settori
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Key of the row being edited: 0 after Load and Azzera, set by a double-click, passed to the
	''' duplicate check and used by Salvataggio to pick insert or update.
	''' </summary>
	Private Id_settore As Double
    Dim Command As New SqlClient.SqlCommand
	''' <summary>
	''' Scroll top and row index taken at double-click, reapplied by Ridimensiona after each reload.
	''' </summary>
	Private PosStart1 As Double
	Private PosDgv1 As Double
	Private StringaExportDataGrid1 As String

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		On Error Resume Next
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' Positions are saved before the row is read so the reload after saving can select the
        ' same row again.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Cells(0) and Cells(1) depend on the column order of the select query; column 0 is
        ' hidden, so the id is read from the grid, not shown.
        Id_settore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        tipo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(1).Value

        tipo.Focus()
	End Sub
	
	Private Sub Settori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormSettori()
		On Error Resume Next
		Ridimensiona()
		Id_settore = 0
	End Sub
	
	Private Sub Salvataggio()
        ' Doppioni Precheck
        If F_DoubleString("settori", "tipo", "idsettore", Me.tipo.Text, Id_settore) = True Then
            MsgBox(S_WarnDescription())
            ApriDbSede.Errore = True
            Exit Sub
        End If
        On Error GoTo ErrSalvataggio
        ' The insert path opens the whole table only to call AddNew; the update path selects the
        ' one row by concatenated id.
        If IsNothing.IsNt(Id_settore) Then
			sql = "select * from settori "
			rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
		Else
			sql = "select * from settori  where idsettore=" & Id_settore
			rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		
		rrcd1.Fields("tipo").Value = tipo.Text
		rrcd1.Update()
		Close_rrcd()

		' From here errors are ignored, so a failed grid reload cannot jump to the handler after
		' the row is already written.
		On Error Resume Next
		
		Ridimensiona()
		Exit Sub

ErrSalvataggio:
		' CancelUpdate runs only if the recordset is open with a pending edit, dropping an
		' unfinished AddNew or change before closing.
		If rrcd1.State <> 0 AndAlso rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
		Close_rrcd()
		MsgBox(Err.Description)
		ApriDbSede.Errore = True
	End Sub
	
	Private Sub Settori_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
        Call Back_Form()
	End Sub
	
	
    Private Sub tipo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles tipo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves focus to Command4, which raises tipo.Leave and so triggers the save.
        If KeyAscii = 13 Then
            Command4.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	Private Sub tipo_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles tipo.Leave
		' On a failed save the text and id stay as they are; only success clears and refocuses the
		' editor.
		If IsNothing.IsNt(tipo.Text) Then Exit Sub
        ApriDbSede.Errore = False
        Call Salvataggio()
		If ApriDbSede.Errore = True Then Exit Sub
        Call Azzera()
		tipo.Focus()
	End Sub
	
	Private Sub Azzera()
		tipo.Text = ""
		Id_settore = 0
	End Sub
	
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    Private Sub Ridimensiona()
		On Error Resume Next
        sql = "SELECT * FROM settori order by tipo"
        Apri_Cs()

        Dim Result As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Result.Clear()
        Result.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        ' Each column header is then replaced by an auto-filter header cell wrapping the original
        ' one.
        Dim bs As New BindingSource(Result, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            Dim en As System.Collections.IEnumerator = DataGrid1.Columns.GetEnumerator()
            While en.MoveNext
                Dim c As System.Windows.Forms.DataGridViewColumn = CType(en.Current, System.Windows.Forms.DataGridViewColumn)
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)

                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            End While
            Dim d As IDisposable = TryCast(en, System.IDisposable)
            If d IsNot Nothing Then
                d.Dispose()
            End If
        End If

        DataGrid1.RowTemplate.Height = 19

        Call Cs_close(cs, Command)
        DataGrid1.Refresh()
        DataGrid1.ReadOnly = True

        On Error Resume Next
		' All columns are made read-only; only column 1, the tipo text, stays visible at 450
		' pixels, and missing columns are skipped under Resume Next.
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns.Item(i).ReadOnly = True
		Next 
		
		DataGrid1.Columns.Item(0).Visible = False
		DataGrid1.Columns.Item(1).Width = 450
		DataGrid1.Columns.Item(2).Visible = False
		DataGrid1.Columns.Item(3).Visible = False
		DataGrid1.Columns.Item(4).Visible = False

		On Error Resume Next
		DataGrid1.Rows.Item(0).Selected = False
		' After a double-click the earlier scroll top is restored and the edited row reselected.
		If Not IsNothing.IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows.Item(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows.Item(0).Selected = False
			DataGrid1.Rows.Item(PosDgv1).Selected = True
		End If
		
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 resets every row, and the template for new rows, to 19 pixels.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

    End Sub

    Private Sub TraduciFormSettori()

        On Error Resume Next
        ' Picks the Label21 caption from the client language code, with Italian as the default.
        Select Case Id_LinguaClient

            Case "EN"
                Label21.Text = "Sectors Activities"
            Case "ES"
                Label21.Text = "Sectores Interv."
            Case "PO"
                Label21.Text = "Intervenção Setores"
            Case "FR"
                Label21.Text = "Intervention Secteurs"
            Case Else
                Label21.Text = "Settori intervento"
        End Select

    End Sub
End Class
