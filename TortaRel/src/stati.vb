' Maintains the stati table. The grid lists every row, a double-click loads the current row into
' the edit fields, and pressing Enter moves focus along DescStato, DataCombo1,
' DataIstituzioneStato, DataSoppressioneStato and IsoValuta. Enter on IsoValuta saves. C_Stato
' holds the IdStato being edited and is 0 in new-record mode. Saving writes through the ADO
' recordsets rrcd1 and rrcd2 on cn, adds a missing area to ZoneGeografiche, syncs the currency
' tables and then reloads the grid. The reload reads through the SqlClient connection cs and
' restores the scroll position and selection saved in PosStart1 and PosDgv1.
Imports System.Data.SqlClient
Imports r = TortaRel.ModuleTraduzioni

Friend Class stati
		Inherits System.Windows.Forms.Form
	Dim da As SqlDataAdapter = New SqlDataAdapter
	Dim ds As DataSet = New DataSet
	Dim StringaCs As String
	Dim Command As SqlCommand = New SqlCommand
	'Per ridimensiona
	Dim PosStart1 As Double
	''' <summary>
	''' Index of the grid's current row, taken on double-click; ridimensiona selects this row again
	''' after every reload.
	''' </summary>
	Dim PosDgv1 As Double
	''' <summary>
	''' Keeps the text of the query last loaded into the grid.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	Dim Stringa_query As String
 
	Dim sql_1 As String
    ''' <summary>
    ''' IdStato of the row loaded by Visualizza. Load and Azzera set it to 0, so Salvataggio
    ''' searches by description instead of by id.
    ''' </summary>
    Dim C_Stato As Double
    Private statusStrip1 As System.Windows.Forms.StatusStrip = New System.Windows.Forms.StatusStrip
    Private filterStatusLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents showAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")
 
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Azzera()
		DescStato.Focus()
	End Sub
	
	''' <summary>
	''' Removes any stati rows whose descstato is null and closes the shared recordsets before the
	''' form closes.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		TblInput = "delete from stati where descstato is null"
		EseguiSqlComm(TblInput)
		Close_rrcd()
		Me.Close()
	End Sub
	
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        ' Nothing is selected, so focus is left where it is.
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        DataIstituzioneStato.Focus()
    End Sub
	
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        DataCombo1.Select(0, Len(DataCombo1.Text))

    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Enter (character code 13) moves on to the founding date, as the KeyPress handlers of the
        ' other fields do.
        If Asc(e.KeyChar) = 13 Then
            DataIstituzioneStato.Focus()
        End If
    End Sub
	
	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		
		' Errors are ignored from here on, so a double-click with no current row leaves the fields
		' unchanged.
		On Error Resume Next
		' Saves the top visible row and the current row so that ridimensiona can bring the user
		' back to the same place after a save reloads the grid.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		Visualizza()
		DescStato.Focus()
	End Sub
	
	Private Sub DataIstituzioneStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataIstituzioneStato.Enter
		With DataIstituzioneStato
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DataIstituzioneStato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataIstituzioneStato.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Then
			DataSoppressioneStato.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	Private Sub DataIstituzioneStato_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataIstituzioneStato.Leave
		Dim D_data As Boolean
		Dim Ss As String
		Ss = DataIstituzioneStato.Text
		' Formatta_data reports through D_data whether the text is an acceptable date. Invalid
		' non-empty text is selected and focus is sent back. Valid text is written back as Ss
		' after Formatta_data has handled it. Empty text is accepted as it is.
		Formatta_data(Ss, D_data)
		If D_data = False And (Not IsNothing.IsNt(Ss)) Then
			
			With DataIstituzioneStato
				.Select(0, Len(.Text))
			End With
			
			DataIstituzioneStato.Focus()
		ElseIf D_data = True Then 
			DataIstituzioneStato.Text = Ss
		End If
	End Sub
	
	Private Sub DataSoppressioneStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSoppressioneStato.Enter
		With DataSoppressioneStato
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DataSoppressioneStato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataSoppressioneStato.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Then
			IsoValuta.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DataSoppressioneStato_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSoppressioneStato.Leave
		Dim D_data As Boolean
		Dim Ss As String
		Ss = DataSoppressioneStato.Text
		' Uses the same date check as the founding date field.
		Formatta_data(Ss, D_data)
		If D_data = False And (Not IsNothing.IsNt(Ss)) Then
			
			With DataSoppressioneStato
				.Select(0, Len(.Text))
			End With
			
			DataSoppressioneStato.Focus()
		ElseIf D_data = True Then 
			DataSoppressioneStato.Text = Ss
		End If
		
		' IsoValuta is enabled and given focus after either branch, so this focus call follows any
		' focus set by the invalid-date branch.
		IsoValuta.Enabled = True
		IsoValuta.Focus()
	End Sub
	
	Private Sub DescStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescStato.Enter
		With DescStato
			.Select(0, Len(.Text))
		End With
	End Sub
	
    Private Sub DescStato_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DescStato.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            DataCombo1.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
	
	Private Sub stati_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
        ' Fills the area combo with ZoneGeografiche rows whose descrizione sorts after '0',
        ' ordered by description. C_Stato starts at 0 so that the first save creates a record.
        CaricaCB(DataCombo1, "Select * from ZoneGeografiche where  descrizione >'0' order by descrizione", "Descrizione", "idautonumber")

		On Error Resume Next
		ridimensiona()
        C_Stato = 0

    End Sub
	
	''' <summary>
	''' Reloads the grid from stati through the SqlClient connection cs. The rows are read into a
	''' DataTable and bound through a BindingSource. Each header cell becomes an auto-filter header
	''' cell. The grid is then made read-only and its columns are sized, with both id columns
	''' hidden.
	''' </summary>
	Private Sub ridimensiona()
        On Error Resume Next
        Stringa_query = "SELECT  IdStato, DescStato, IdNazionaleStato, DataIstituzioneStato, DataSoppressioneStato, IsoValuta, Area from stati order by DescStato"
        Apri_Cs()
        Dim tb As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = Stringa_query
        StringaExportDataGrid1 = Command.CommandText
        tb.Clear()
        tb.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(tb, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                ' The font size is given in pixels, and RowTemplate.Height 19 below fits that
                ' size. F12 in DataGrid1_KeyUp uses the same height.
                column.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        cs.Close()


        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 300
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(4).Width = 100
        DataGrid1.Columns(5).Width = 100
        DataGrid1.Columns(6).Width = 150
        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(1).HeaderText = "Stato"

        DataGrid1.Columns(3).HeaderText = "Istituzione Stato"
        DataGrid1.Columns(4).HeaderText = "Soppressione Stato"
        DataGrid1.Columns(5).HeaderText = "ISO valuta"



        ' Clears the default selection of row 0. Example: a double-click on row 42 with row 30 at
        ' the top stores PosStart1=30 and PosDgv1=42, so the grid scrolls to 30 and selects 42.
        ' Errors are ignored, so an index past the end after rows are deleted simply leaves
        ' nothing selected.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True
        End If
    End Sub
	
	''' <summary>
	''' Writes the edit fields to stati. With an empty C_Stato, a row with the same description is
	''' looked for first. If one is found, the user confirms overwriting it, and otherwise a new row
	''' is added. With an id set, the row with that id is updated. Afterwards the area and the
	''' currencies are synced and the grid is reloaded.
	''' </summary>
	Private Sub Salvataggio()

        If IsNothing.IsNt(DescStato.Text) Or LCase(DescStato.Text) = "" Then
            Exit Sub
		End If
		If IsNothing.IsNt(C_Stato) Then
            ' Controlla_Likestringa prepares the typed description for the LIKE pattern. If
            ' several rows match, the first one is overwritten.
            TblInput = "select * from stati where  descstato like '" & Controlla_Likestringa(DescStato.Text) & "'"
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rrcd1.EOF Then
                If MsgBox(r.S_SicSostituire, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    rrcd1.Close()
                    Exit Sub
                End If
			Else
				rrcd1.AddNew()
			End If
		Else
            ' C_Stato comes from the IdStato cell, so it is concatenated here as a number.
            TblInput = "select * from stati where idstato = " & C_Stato
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		
        ' From here on field errors are ignored, so a value the column rejects is skipped and the
        ' remaining fields and the Update still run.
        On Error Resume Next

        With rrcd1

            .Fields("DescStato").Value = DescStato.Text
            .Fields("DataIstituzioneStato").Value = DataIstituzioneStato.Text
            .Fields("DataSoppressioneStato").Value = DataSoppressioneStato.Text
            ' An empty suppression date is stored as an empty string.
            If IsNothing.IsNt(DataSoppressioneStato.Text) Then
                .Fields("DataSoppressioneStato").Value = ""
            End If
            .Fields("IsoValuta").Value = Trim(IsoValuta.Text)
            ' The area is stored as the combo's text, not as the ZoneGeografiche id.
            .Fields("Area").Value = DataCombo1.Text

        End With

        rrcd1.Update()

        ' A typed area that is not yet in ZoneGeografiche is inserted there. The combo itself is
        ' only refilled on Load.
        If DataCombo1.Text <> "" And Not IsNothing.IsNt(DataCombo1.Text) Then

            TblInput = "select * from Zonegeografiche where descrizione ='" & Replace(DataCombo1.Text, "'", "''") & "'"
            rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd2.EOF Then
                rrcd2.AddNew()
                rrcd2.Fields("descrizione").Value = DataCombo1.Text
                rrcd2.Update()
            End If
		End If
		On Error Resume Next
		Close_rrcd()
		' AggiornaValute runs before the grid reload and uses the C_Stato and IsoValuta values
		' that are still on the form.
		AggiornaValute()
		ridimensiona()
	End Sub
	
	''' <summary>
	''' Syncs the currency of an existing state into valute and valuteloco. New states (empty
	''' C_Stato), an empty IsoValuta, "euro" in any letter case, and state id 1 are all skipped.
	''' </summary>
	Private Sub AggiornaValute()
        If IsNothing.IsNt(C_Stato) Then
            Exit Sub
        End If
        If IsNothing.IsNt(IsoValuta.Text) Then
            Exit Sub
        End If
        If LCase(IsoValuta.Text) = "euro" Then
            Exit Sub
        End If

        Close_rrcd()
        If C_Stato <> 1 Then

            If Not LCase(Trim(IsoValuta.Text)) Like "euro" Then
                ' Ensures that valute has a row for the currency under idsede 1. A new row takes
                ' F_MaxIdValuta() + 1 as its id.
                TblInput = "select * from valute where Idsede = 1 AND descrizione ='" & Replace(Trim(IsoValuta.Text), "'", "''") & "'"

                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1.Fields("id").Value = F_MaxIdValuta() + 1
                    rrcd1.Fields("descrizione").Value = Trim(IsoValuta.Text)
                    rrcd1.Fields("idsede").Value = 1
                    rrcd1.Update()
                End If
                rrcd1.Close()
            End If
            ' For each elencosedi row of this state, the valute entry is checked again and the
            ' valuteloco row of that sede is created or overwritten. Its id comes from F_Valuta,
            ' so it matches the valute entry.
            TblInput = "Select * from elencosedi where idstato =" & C_Stato
            rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error Resume Next

            While Not rrcd2.EOF
                sql = "select * from valute where Idsede = 1 AND  descrizione like '" & Replace(LCase(Trim(IsoValuta.Text)), "'", "''") & "'"
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1.Fields("id").Value = F_MaxIdValuta() + 1
                    rrcd1.Fields("descrizione").Value = Trim(IsoValuta.Text)
                    rrcd1.Fields("idsede").Value = 1
                    rrcd1.Update()
                End If
                rrcd1.Close()

                TblInput = "select * from valuteloco where Idsede = " & rrcd2.Fields("idsede").Value & " AND descrizione ='" & Replace(Trim(IsoValuta.Text), "'", "''") & "'"

                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("id").Value = F_Valuta(Trim(IsoValuta.Text))
                rrcd1.Fields("descrizione").Value = Trim(IsoValuta.Text)
                rrcd1.Fields("idsede").Value = rrcd2.Fields("idsede").Value


                rrcd1.Update()
                rrcd1.Close()
                rrcd2.MoveNext()
            End While
            ' Removes the valuteloco rows whose id no longer exists in valute.
            sql = "delete  from valuteloco where not exists(select id from valute where valuteloco.id=valute.id)"
            EseguiSqlComm(sql)
            Close_rrcd()
        End If
    End Sub
	
	''' <summary>
	''' Copies the grid's current row into the edit fields and puts the form into update mode
	''' through C_Stato. Null dates and a null currency clear their fields. A null description or a
	''' null area leaves the previous text in place.
	''' </summary>
	Private Sub Visualizza()
		If IsNothing.IsNt(DataGrid1.RowCount) Then
			Exit Sub
		End If
		
        C_Stato = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
		
        If Not IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DescStato").Value) Then
            DescStato.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DescStato").Value
        End If
        If Not IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataIstituzioneStato").Value) Then
            DataIstituzioneStato.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataIstituzioneStato").Value
        Else
            DataIstituzioneStato.Text = ""
        End If
        If Not IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataSoppressioneStato").Value) Then
            DataSoppressioneStato.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DataSoppressioneStato").Value
        Else
            DataSoppressioneStato.Text = ""
        End If
        If Not IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value) Then
            IsoValuta.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value
        Else
            IsoValuta.Text = ""
        End If
        If Not IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Area").Value) Then
            DataCombo1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Area").Value
        End If
    End Sub
	
	''' <summary>
	''' Returns the form to new-record mode. The next save then matches by description instead of by
	''' id.
	''' </summary>
	Private Sub Azzera()
        C_Stato = 0

        DescStato.Text = ""
        DataCombo1.Text = ""
        On Error Resume Next
        IsoValuta.Text = ""
        DataIstituzioneStato.Text = ""
        DataSoppressioneStato.Text = ""

    End Sub
	
	Private Sub stati_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		
		TreatForms.Back_Form()
	End Sub
	
	Private Sub IsoValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IsoValuta.Enter
		With IsoValuta
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub IsoValuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IsoValuta.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		
		If KeyAscii = 13 Then
			
			' Errore is cleared before the save, so the form is cleared and focus returns to
			' DescStato only when the save does not set it. The grid is reloaded again after the
			' save in either case.
			ApriDbSede.Errore = False
			Salvataggio()
			
			ridimensiona()
			If Not ApriDbSede.Errore Then
				Azzera()
				ridimensiona()
				DescStato.Focus()
			End If
			
			
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		
		On Error Resume Next
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		
        ' F12 resets every existing row to the height that ridimensiona gives the row template.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If
        
		
	End Sub
End Class
