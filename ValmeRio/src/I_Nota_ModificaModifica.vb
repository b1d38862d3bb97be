''' <summary>
''' Shows the notes of one year dated after a cut-off date in a filterable grid, and lets the user
''' pick one to edit in the form loaded as "i_Nota_Modifica". Ridimensiona builds and runs the
''' query, binds the result and lays out the columns; it runs whenever Enter or Tab is pressed in
''' Anno or Numero_Ricerca, and whenever Numero_Ricerca gets focus. Double-clicking a row copies its
''' values into the shared variables Id_Nota, Data_Nota, N_transizione and Sede_Passaggio and
''' enables Command2. Command2 then opens the editing form from those variables. The Load handler
''' resets the same variables, so each opening starts with no note picked.
''' </summary>
Friend Class I_Nota_ModificaModifica

    Private Stringa_sql As String
	Dim StringaExportDataGrid1 As String
	Private Command As New SqlClient.SqlCommand
	Private DataDefinitiva As Date
	Private C_Sede As Short

    ''' <summary>
    ''' Rebuilds the grid from scratch, so any earlier selection or filter is gone once it returns.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Only notes dated strictly after the value returned by LaDataDef are listed.
        DataDefinitiva = LaDataDef()


        Stringa_sql = "SELECT  Notaintestazione.idautonumber,"
        Stringa_sql = Stringa_sql & " Notaintestazione.NumeroNota,"
        Stringa_sql = Stringa_sql & " Notaintestazione.DataNota,"
        Stringa_sql = Stringa_sql & " Notaintestazione.idcontatto,"
		Stringa_sql = Stringa_sql & " contatti.NomeSocietà,"
		Stringa_sql = Stringa_sql & " Notaintestazione.idNota,"
		Stringa_sql = Stringa_sql & " Notaintestazione.idsede,"
		Stringa_sql = Stringa_sql & " Notaintestazione.numerotransazione"
		Stringa_sql = Stringa_sql & " FROM Notaintestazione  left JOIN contatti ON Notaintestazione.IDContatto = contatti.IdContatto"
		Stringa_sql = Stringa_sql & " where "
        Stringa_sql = Stringa_sql & " Notaintestazione.DataNota > " & StringaData(DataDefinitiva)

        ' The year is bound as a parameter from Anno.Text, while the date and the number window
        ' are written straight into the SQL text.
        Stringa_sql = Stringa_sql & " and year(Notaintestazione.DataNota) = @Anno"
		' A search number widens to a window of ten either side; for example, 25 gives NumeroNota
		' between 15 and 35.
		If Not IsNt(Numero_Ricerca.Text) Then
			Stringa_sql = Stringa_sql & " and Notaintestazione.NumeroNota between " & CDbl((Numero_Ricerca.Text)) - 10 & " and " & CDbl((Numero_Ricerca.Text)) + 10
		End If


		' The ORDER BY names NumeroNota first, so rows come back by note number.
		Stringa_sql = Stringa_sql & " order by "
		Stringa_sql = Stringa_sql & " Notaintestazione.NumeroNota,"
		Stringa_sql = Stringa_sql & " Notaintestazione.DataNota,"
		Stringa_sql = Stringa_sql & " Notaintestazione.idcontatto,"
		Stringa_sql = Stringa_sql & " contatti.NomeSocietà"


		Apri_Cs()

		Elenco = New DataTable
		Command = cs.CreateCommand
		Command.CommandText = Stringa_sql
		Command.Parameters.AddWithValue("@Anno", Anno.Text)
		StringaExportDataGrid1 = Command.CommandText

		Elenco.Clear()
		' DataTable.Load reads every row from the reader. That is why the connection can be closed
		' further down while the grid is still bound to Elenco.
		Elenco.Load(Command.ExecuteReader())
		Command.Dispose()


		DataGrid1.InitializeLifetimeService()
        Dim tmp_BindingSource As BindingSource = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = tmp_BindingSource

        If Not DataGrid1.DataSource Is Nothing Then
			For Each col As DataGridViewColumn In DataGrid1.Columns
				' Each header cell is wrapped in an auto-filter header, so the user can filter the
				' grid column by column.
				col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
				col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

			Next col
		End If
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command)
		DataGrid1.ReadOnly = True
		' The column indexes follow the SELECT order: 0 is idautonumber, 1 is NumeroNota, 2 is
		' DataNota, 3 is idcontatto and 4 is NomeSocietà.
		DataGrid1.Columns(0).Visible = False
		DataGrid1.Columns(1).Width = 100
		DataGrid1.Columns(1).HeaderText = " Nr." & vbNewLine & " Nota"
		DataGrid1.Columns(2).Width = 100
		DataGrid1.Columns(2).HeaderText = " Data" & vbNewLine & "  Reg."
		DataGrid1.Columns(3).Visible = False
		DataGrid1.Columns(3).HeaderText = ""
        DataGrid1.Columns(4).Width = 360
		DataGrid1.Columns(4).HeaderText = "Cliente"
		DataGrid1.Columns(4).HeaderText = "Tipo" & vbNewLine & "Fatt."
		DataGrid1.Columns(5).Visible = False
		DataGrid1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		DataGrid1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


		' Hides idNota, idsede and numerotransazione. Double-click still reads these columns by
		' name.
		For i = 5 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).Visible = False
		Next i
		For i = 0 To DataGrid1.Columns.Count - 1

			DataGrid1.Columns(i).ReadOnly = True
		Next i
		TraduciFormDataGrid_i_Nota_ModificaModifica()


	End Sub

	Private Sub Anno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Anno.Enter
		With Anno

			.Select(0, Len(.Text))

		End With
	End Sub

	Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Key code 13 is Enter and 9 is Tab. The grid is only reloaded, and focus moved on to
		' Numero_Ricerca, once a year has been typed.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(Anno.Text) Then
				Call Ridimensiona()
				Numero_Ricerca.Focus()

			End If

		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' Acts only after a double-clicked row has filled the note id, the transaction number and
		' the branch.
		If Not IsNt(Id_Nota) And Not IsNt(N_transizione) And Not IsNt(Sede_Passaggio) Then
			verofalso = False
			Me.Cursor = Cursors.WaitCursor
			' If verofalso is set during this call, this form stays visible with Command2 enabled.
			' Otherwise Command2 is disabled and the form is hidden.
			LoadForm("i_Nota_Modifica", True)
			Me.Cursor = Cursors.Default

			If verofalso Then
				Exit Sub
			Else
				Command2.Enabled = False

				Me.Hide()
			End If
		End If

	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub


	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        ' Errors are ignored, so a missing column or an unconvertible value leaves the earlier
        ' assignments in place.
        On Error Resume Next
        If DataGrid1.CurrentRow Is Nothing Then
            Command2.Enabled = False
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor

        ' Id_Nota briefly holds the note number here, then gets the idnota column's value a few
        ' lines below.
        Id_Nota = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("NumeroNota").Value
        ' Formatting the value as a short date and converting it back keeps only the date part
        ' before it is checked.
        Data_Nota = CDate(FormatDateTime(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("DataNota").Value, DateFormat.ShortDate))
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("numerotransazione").Value
        Id_Nota = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idnota").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells.Item("idsede").Value
		Nrmov.Text = N_transizione


		' The check on Data_Nota decides the path. When it passes, Command2 is simply enabled.
		' When it fails, the code jumps to l1, which clears Id_Nota to 0 and calls Close_rrcd
		' before enabling the button.
		If DataDefinitivaLeggi(Data_Nota) Then
		Else
			GoTo l1
		End If

		Command2.Enabled = True

		Me.Cursor = Cursors.Default
		Command2.Focus()
		Exit Sub
l1:
		Me.Cursor = Cursors.Default
		Id_Nota = 0
		Close_rrcd()
		Command2.Enabled = True

		Command2.Focus()
	End Sub

	Private Sub I_Nota_ModificaModifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Call TraduciFormI_Nota_ModificaModifica()


		' Sets the global branch id only when it is still empty.
		If IsNt(Id_SedeGlobale) Then
			Call IdSedeGlobal()

		End If

		' Clears the choice left from any earlier use of the form, so Command2 cannot act on a
		' stale note.
		Close_rrcd()
		Id_Nota = 0
		C_Sede = 0
		N_transizione = 0
		Nrmov.Text = 0
        On Error Resume Next
        Anno.Focus()

	End Sub

	Private Sub I_Nota_ModificaModifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Errors in Back_Form are ignored, so closing the form always completes.
        Back_Form()
	End Sub

	Private Sub Numero_Ricerca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numero_Ricerca.Enter
		On Error Resume Next
		' Entering the number box reloads the grid and disables Command2. The button stays off
		' until a row is double-clicked again.
		Call Ridimensiona()
		Command2.Enabled = False
		With Numero_Ricerca
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Numero_Ricerca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numero_Ricerca.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Call Ridimensiona()

		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        With DataGrid1

			If eventArgs.KeyCode = Keys.F12 Then
				' F12 puts the height of the rows shown, and of rows created later, back to 19.
				DataGrid1.RowTemplate.Height = 19
				For Each r As DataGridViewRow In DataGrid1.Rows
					r.Height = 19
				Next
			End If


		End With
	End Sub

	Private Sub TraduciFormI_Nota_ModificaModifica()
        On Error Resume Next

        ' Chooses the captions by client language code, and any code not listed gets the Italian
        ' text.
        Select Case Id_LinguaClient
			Case "EN"
				Command2.Text = "Edit"
				Label1.Text = "Year Budget"
				Label21.Text = "Edit Debit Notes"
				Label22.Text = "Note Nr."
				Label3.Text = "No. PN"

			Case "ES"
				Command2.Text = "Enmendar"
				Label1.Text = "Año Budget"
				Label21.Text = "Enmendar Notas de Débito"
				Label22.Text = "Nr. Nota"
				Label3.Text = "No. PN"

			Case "PO"
				Command2.Text = "Fixar"

				Label1.Text = "Ano Orçamento"
				Label21.Text = "Correção títulos da dívida"
				Label22.Text = "Nr. Nota"
				Label3.Text = "No. PN"

			Case "FR"
				Command2.Text = "Fixer"

				Label1.Text = "Année budget"
				Label21.Text = "Correction note de la dette"
				Label22.Text = "Nr. Remarque"
				Label3.Text = "N. PN"

			Case Else
				'IT
				Command2.Text = "Correggi"
				Label1.Text = "Anno Budget"
				Label21.Text = "Correzione Note Di Debito"
				Label22.Text = "Nr. Nota"
				Label3.Text = "Nr PN"
		End Select

	End Sub
End Class
