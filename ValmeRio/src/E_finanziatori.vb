' Keeps the finanziatore table, where each funder has a name (Finanziatore) and a short code
' (Type), and shows every row in DataGrid1. Double-clicking a grid row loads it into the two edit
' fields, and Button1 then saves it through Salvataggio. Salvataggio inserts or updates depending
' on Id_linea and then reloads the grid with Ridimensiona. Command3 deletes the selected row only
' when no project, proposal, archive or account-type row points to its id. The shared Errore flag
' is cleared by Button1_Click and set by Salvataggio, and its final value decides whether the form
' is cleared after a save.
Option Strict Off
Option Explicit On
Imports ADODB


Partial Friend Class E_finanziatori
	Inherits System.Windows.Forms.Form

	Dim Command As New SqlClient.SqlCommand
	''' <summary>
	''' PosStart1 holds the first visible row and PosDgv1 the selected row, both taken at
	''' double-click time; Ridimensiona uses them to put the view back after a reload.
	''' </summary>
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
	''' <summary>
	''' Holds the SQL text of the grid query, written each time Ridimensiona runs.
	''' </summary>
	Dim StringaExportDataGrid1 As String

	''' <summary>
	''' Id of the record loaded for editing. Salvataggio inserts when IsNt(Id_linea) holds and
	''' updates otherwise. Azzera, Load and each successful save set it back to 0.
	''' </summary>
	Dim Id_linea As Double
	Dim posizione_DataGrid1 As Double
	''' <summary>
	''' Set from the row's idsottosettore by Visualizza and reset to 0 by Load and Azzera.
	''' </summary>
	Dim C_settore As Double
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Sets Errore and focuses the field when Tipo or Finanziatore is empty. Otherwise it rejects a
	''' Type already used by another row, then writes the record and reloads the grid.
	''' </summary>
	Private Sub Salvataggio()
		If IsNt(Me.Tipo.Text) Then
			Errore = True
			Me.Tipo.Focus()
		Else
			
			If IsNt(Me.Finanziatore.Text) Then
				Errore = True
				Me.Finanziatore.Focus()
			Else

				With rrcd1
					sql = "select * from finanziatore "
					sql = sql & vbCrLf & " where "
					' When editing, the record itself is left out so an unchanged code does not
					' count as a duplicate. For id 7 and code ABC the filter reads: not
					' idfinanziatore = 7 and Type like 'ABC'.
					If Not IsNt(Id_linea) Then
						sql = sql & vbCrLf & " not idfinanziatore = " & Id_linea
						sql = sql & vbCrLf & "  and "
					End If
					sql = sql & vbCrLf & " Type " & " like '" & Controlla_Likestringa(Me.Tipo.Text) & "'"
					.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

					If Not .EOF Then
						.Close()
						MsgBox(S_DatoUsato())
                        Errore = True
					Else
						.Close()
                        ' From here on, errors do not stop the routine. This lets Err.Number be
                        ' tested after Update, so a failed write cancels the pending change, shows
                        ' the message and sets Errore.
                        On Error Resume Next
						If IsNt(Id_linea) Then

							sql = "Select * from finanziatore "
							rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


							rrcd1.AddNew()
							rrcd1.Fields("Finanziatore").Value = Me.Finanziatore.Text
							rrcd1.Fields("Type").Value = Me.Tipo.Text
                            rrcd1.Update()
                            If Err.Number <> 0 Then Errore = True : MsgBox(Err.Description) : rrcd1.CancelUpdate()

                            rrcd1.Close()

                            GiveIdFinanziatore()
                        Else
                            sql = "Select * from finanziatore where idFinanziatore=" & Id_linea
							rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

							rrcd1.MoveFirst()
							rrcd1.Fields("Finanziatore").Value = Me.Finanziatore.Text
                            rrcd1.Fields("Type").Value = Me.Tipo.Text
                            rrcd1.Update()
                            If Err.Number <> 0 Then Errore = True : MsgBox(Err.Description) : rrcd1.CancelUpdate()

                            rrcd1.Close()
                            GiveIdFinanziatore()
                        End If
						' Id_linea is cleared only on success, so after a failed save the same
						' record stays the target of the next attempt.
						If Not Errore Then Id_linea = 0
                        Ridimensiona()
                    End If

				End With
				End If
		End If
	End Sub
	''' <summary>
	''' Clears the fields and Id_linea so the next save inserts a new funder.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Azzera()
        Me.Finanziatore.Focus()

    End Sub

	''' <summary>
	''' Shows the wait cursor while AccessReport opens the named report from the database at
	''' Percorso_db, then restores it. Command5 and Command6 follow the same pattern.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Cursor = Cursors.AppStarting

		AccessReport(Percorso_db, "finanziatore", 2)
		Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Deletion needs the AB_Cancella permission, is refused for the row whose id is 1, and needs a
	''' Yes answer. The referencing tables are then checked in order: progetti, progettiproposte,
	''' progettiarchivio, tipi_di_Conto.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		If Not AB_Cancella Then
			MsgBox(S_NonAutorizzato())
			Exit Sub
		End If

		If DataGrid1.CurrentRow Is Nothing Then Exit Sub
		If DataGrid1.Item(0, DataGrid1.CurrentRow.Index).Value = 1 Then
			MsgBox(S_WarnNoDelAllowd())
			Exit Sub
		End If

		If MsgBox(S_SicuroCancella(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub


		' Id_linea is borrowed to hold the id being deleted, so its previous value is saved here
		' and put back afterwards. This keeps a record that is open for editing as the save
		' target.
		Dim Id_prec As Double = Id_linea
		Id_linea = CDbl(DataGrid1.Item(0, DataGrid1.CurrentRow.Index).Value)
		posizione_DataGrid1 = DataGrid1.CurrentRow.Index
		If IsNt(Id_linea) Then Exit Sub
		TblInput = "select idfinanziatore from progetti where idfinanziatore = " & Id_linea
		With rrcd1
			.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' When a referencing row exists, the empty branch skips the delete without any
			' message, and the recordset is left open for the check further down.
			If Not .EOF Then
			Else
				'NO PROGETTI
				.Close()
				TblInput = "select idfinanziatore from progettiproposte where idfinanziatore = " & Id_linea
				.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not .EOF Then
				Else
					'NO PROPOSTE
					.Close()
					TblInput = "select idfinanziatore from progettiarchivio where idfinanziatore = " & Id_linea
					.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					If Not .EOF Then
					Else
						'NO ARCHIVIO
						.Close()
						TblInput = "select idfinanziatore from tipi_di_Conto where idfinanziatore = " & Id_linea
						.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
						If Not .EOF Then
						Else
							'NO tipi_di_Conto
							.Close()
						EseguiSqlComm("delete from finanziatore where idfinanziatore = " & Id_linea)
					End If
				End If
			End If
			End If
			' Closes the recordset left open when one of the reference checks found a row.
			If .State <> ObjectStateEnum.adStateClosed Then .Close()
			Id_linea = Id_prec
            Ridimensiona()

            On Error Resume Next
            ' Tries to scroll back to the old row index. If the deleted row was the last one, that
            ' index may be out of range, and the error is passed over by Resume Next.
            DataGrid1.FirstDisplayedScrollingRowIndex = posizione_DataGrid1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(posizione_DataGrid1).Selected = True


        End With

    End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Cursor = Cursors.AppStarting

		AccessReport(Percorso_db, "finanziatore1", 2)
		Cursor = Cursors.Default

    End Sub

	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Cursor = Cursors.AppStarting

		AccessReport(Percorso_db, "settori", 2)
		Cursor = Cursors.Default

    End Sub

	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next

		' Saves the scroll and selection positions so that the Ridimensiona call after a save can
		' restore them.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub

		Visualizza()
		Me.Finanziatore.Focus()

    End Sub

	Private Sub Finanziatore_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Finanziatore.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) moves focus to the code field. The key is passed on unchanged,
        ' because KeyAscii is never set to 0 here.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Me.Tipo.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	Private Sub Finanziatore_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Finanziatore.Enter
		With Me.Finanziatore
			' Selects all the text on entry, so typing replaces the old value.
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Translates the labels, fills the grid, and starts with Id_linea at 0 so the first save
	''' inserts.
	''' </summary>
	Private Sub E_finanziatori_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormE_finanziatori()

		On Error Resume Next
		C_settore = 0

    On Error Resume Next
        Ridimensiona()

        Id_linea = 0


    End Sub

    ''' <summary>
    ''' Reloads the grid with every funder, sorted by name and then by code. Each column header gets
    ''' an auto-filter header cell, and the grid is made read-only.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        'DATAGRID1
        sql = "SELECT F.idFinanziatore,"
        sql = sql & vbCrLf & " F.Finanziatore "
        sql = sql & vbCrLf & ", F.Type "
        sql = sql & vbCrLf & " FROM finanziatore as f "
        sql = sql & vbCrLf & " order by F.Finanziatore,F.Type"


        Apri_Cs()

        Dim dt As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        dt.Clear()
        dt.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource
        bs.DataSource = dt
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs


        For Each column As DataGridViewColumn In DataGrid1.Columns
            column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
            column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
        Next
        DataGrid1.RowTemplate.Height = 19


        'Finally, close the connection.
        Cs_close(cs, Command)


        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Column positions follow the SELECT order: 0 is the hidden id, 1 is the name and 2 is the
        ' code.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Finanziatore"
        DataGrid1.Columns(1).Width = 300
        DataGrid1.Columns(2).HeaderText = "Sigla abbreviata"
        DataGrid1.Columns(2).Width = 100
        TraduciFormDataGrid_e_finanziatori()


        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll position and selection saved at the last double-click. If no
        ' double-click has happened yet, only the first row's selection is cleared.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If


    End Sub
    ''' <summary>
    ''' Copies the current grid row into the edit fields and sets Id_linea, so the next save updates
    ''' that row. A failed read jumps to fine, and its Resume Next continues with the next
    ''' statement, so the remaining fields still load.
    ''' </summary>
    Private Sub Visualizza()

        sql = "SELECT F.idFinanziatore,"
        sql = sql & vbCrLf & " F.Finanziatore, "
        sql = sql & vbCrLf & " F.idsottosettore, "
        sql = sql & vbCrLf & " S.Tipo, "
        sql = sql & vbCrLf & " SS.SottoTipo, "
        sql = sql & vbCrLf & " F.Type, "
        sql = sql & vbCrLf & " F.LineaFinanziaria, "
        sql = sql & vbCrLf & " F.NumeroLineaFinanziaria "
        On Error GoTo fine

        Id_linea = CDbl(DataGrid1.Item("IdFinanziatore", DataGrid1.CurrentRow.Index).Value)
        If Not IsNt(DataGrid1.Item("Finanziatore", DataGrid1.CurrentRow.Index).Value) Then
            Me.Finanziatore.Text = CStr(DataGrid1.Item("Finanziatore", DataGrid1.CurrentRow.Index).Value)
        End If
        C_settore = CDbl(DataGrid1.Item("idsottosettore", DataGrid1.CurrentRow.Index).Value)

        If Not IsNt(DataGrid1.Item("Type", DataGrid1.CurrentRow.Index).Value) Then
            Me.Tipo.Text = CStr(DataGrid1.Item("Type", DataGrid1.CurrentRow.Index).Value)
        Else
            ' A null code clears the field, so the value from the previously shown record is not
            ' kept.
            Me.Tipo.Text = ""
        End If
        Exit Sub

fine:
        Resume Next
    End Sub

	Private Sub E_finanziatori_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Back_Form runs with errors ignored, so closing the form does not stop on a failure
		' there.
		On Error Resume Next
		Call Back_Form()

	End Sub

	Private Sub Azzera()
		C_settore = 0
		Id_linea = 0
		Me.Finanziatore.Text = ""
		Me.Tipo.Text = ""
	End Sub

    Private Sub Tipo_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Tipo.Enter

        With Me.Tipo
            .Select(0, Len(.Text))
        End With
    End Sub
	''' <summary>
	''' Enter or Tab is marked handled here. A code that starts with a digit gets an A in front and
	''' focus stays on the field, so 3X becomes A3X; any other code moves focus to Button1.
	''' </summary>
	Private Sub tipo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tipo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True

			Dim PrimoCarattere As String = Microsoft.VisualBasic.Left(Tipo.Text, 1)
			If IsNumeric(PrimoCarattere) Then
				MsgBox("1st char cannot be numeric!!")
                Tipo.Text = "A" & Tipo.Text
                Exit Sub
            Else
					Button1.Focus()
			End If
		End If

	End Sub
	Private Sub tipo_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Tipo.Leave
		' The code is passed through Controlla_stringa whenever the field loses focus, so the
		' saved text is the returned value.
		Tipo.Text = Controlla_stringa(Tipo.Text)
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub

		' 123 is Keys.F12. The row height change affects the rows shown and rows created later.
		If KeyCode = 123 Then
			' Setting RowTemplate alone would only affect rows created later, so the loop also
			' resizes the rows already shown.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		Else

		End If

	End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Errore is cleared before the save so that an earlier failure does not block clearing the
        ' form. An empty code returns here with no message, before Salvataggio's own check.
        Errore = False
        If IsNt(Tipo.Text) Then Exit Sub
        Call Salvataggio()
        If Not Errore Then
            Azzera()
            Me.Finanziatore.Focus()
        End If
    End Sub

    Private Sub TraduciFormE_finanziatori()

        On Error Resume Next
        With Me
            ' Any language code other than EN, ES, PO or FR gets the Italian labels.
            Select Case Id_LinguaClient
                Case "EN"

                    .Label1.Text = "Donor"
                    .Label21.Text = "Donor"
                    .Label3.Text = "Nickname"

                Case "ES"

                    .Label1.Text = "Donante"
                    .Label21.Text = "Donante"
                    .Label3.Text = "Apodo"

                Case "PO"
                    .Label1.Text = "Financista"
                    .Label21.Text = "Financista"
                    .Label3.Text = "Abreviatura"

                Case "FR"
                    .Label1.Text = "Financier"
                    .Label21.Text = "Financier"
                    .Label3.Text = "Abréviation"

                Case Else
                    .Label1.Text = "Finanziatore"
                    .Label21.Text = "Finanziatore"
                    .Label3.Text = "Sigla abbreviata"

            End Select

        End With

    End Sub

End Class
