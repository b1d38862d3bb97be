' Fills the account combo, shows one contact's details in the form's fields and handles work on
' the grid of payment rows. The form's methods share state through module-level variables such as
' C_progR, C_Conto, C_Fornitore, N_riga, PosStart1, PosDgv1 and SalvaValore. CaricaDcBitem picks
' one of four queries on conti, according to which option button is checked, and loads the result
' into DCBItem. Visualizza reads a single contatti row into the fields and sets how the type combo
' looks. The grid handlers record the scroll position and current row, start editing on chosen
' columns, write the Emetti flag straight to the database and keep each cell's value from before
' an edit.
Partial Friend Class PagamentiEmissione3
	Inherits System.Windows.Forms.Form

	Private Sub CaricaDcBitem()
		' Without a project in C_progR no query is built, and DCBItem keeps its current contents.
		If IsNt(C_progR) = True Then Exit Sub
		If Option12.Checked = True Then

			' Shows accounts of project 10000001 with IdMastro 4, plus the current project's
			' accounts, plus any account named by a TipoAnagrafica row, with the label "NomeConto
			' ContoReport".
			sql = "Select  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ( idprogetto = 10000001 and IdMastro = 4) "
			If IsNt(C_progR) = False Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") "
			End If
			sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		ElseIf Option10.Checked = True Then
			' Same label parts in reverse order, "ContoReport NomeConto", and sorted that way.
			' Project 10000001 limits the list to its IdMastro 4 accounts, and any other project
			' shows only its own accounts.
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " WHERE "
			If Not (C_progR = 10000001) Then
				sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") "
			Else
				sql = sql & vbCrLf & "(idprogetto = 10000001 and IdMastro = 4 ) "
			End If

			sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		ElseIf Option11.Checked = True Then
			' The value is appended right after "idprogetto =". For example, C_progR = 25 gives
			' "idprogetto = 25", while 10000001 gives "idprogetto = 10000001 and IdMastro = 4"
			' inside the parentheses.
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("

			sql = sql & vbCrLf & " idprogetto =  "
			If C_progR = 10000001 Then
				sql = sql & vbCrLf & " 10000001 and IdMastro = 4"
			Else
				sql = sql & C_progR
			End If

			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		Else
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " FROM conti "
			sql = sql & vbCrLf & " where ("

			If Not (C_progR = 10000001) Then
				sql = sql & vbCrLf & " (idprogetto =  " & C_progR & ") "
			Else
				sql = sql & vbCrLf & " (idprogetto = 10000001 and IdMastro = 4) "
			End If

			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " OR Exists (SELECT idConto From TipoAnagrafica where idConto= conti.idconto)"
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		' The combo shows NomeConto and holds Idconto as the value for each item.
		CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")
		' From here on, an error in the lookup of C_Conto does not stop the method. The combo text
		' may simply stay as it was.
		On Error Resume Next
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

	End Sub
	Private Sub Visualizza()
		' With no contact selected, the type combo stays editable. The two OLE colours (BGR order)
		' mark the editable and the locked state.
		If IsNt(C_Fornitore) = True Then
			DataTipoAnagr.Enabled = True
			DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
		Else
			DataTipoAnagr.Enabled = False
			DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			Dim rd As New ADODB.Recordset
			rd.Open("SELECT * from contatti where idcontatto=" & C_Fornitore, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			' Defaults are set first, and each one is replaced below only if the contact's
			' matching field is not null.
			C_Pagamento = 1
			C_sede = Identificasede.Id_SedeGlobale
			C_Stato = F_StatoSede(C_sede)


			If IsNt(rd.Fields("IDPagamento").Value) = False Then C_Pagamento = rd.Fields("IDPagamento").Value
			If IsNt(rd.Fields("nomesocietà").Value) = False Then NomeSocietà.Text = rd.Fields("nomesocietà").Value
			' From here on, an error such as a missing column skips to the next statement, so the
			' fields that follow still load.
			On Error Resume Next
			If IsNt(rd.Fields("idsede").Value) = False Then C_sede = rd.Fields("idsede").Value
			If IsNt(rd.Fields("Indirizzo").Value) = False Then Indirizzo.Text = rd.Fields("Indirizzo").Value
			If IsNt(rd.Fields("Città").Value) = False Then DataCombo1.Text = rd.Fields("Città").Value
			If IsNt(rd.Fields("statooprovincia").Value) = False Then statooprovincia.Text = rd.Fields("statooprovincia").Value
			If IsNt(rd.Fields("cap").Value) = False Then Cap.Text = rd.Fields("cap").Value
			' With no IdStato, C_Stato keeps the value from F_StatoSede and the state combo shows
			' "Seleziona".
			If IsNt(rd.Fields("IdStato").Value) = False Then
				C_Stato = rd.Fields("IdStato").Value
				DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_Stato)
			Else
				DataCombo2.Text = "Seleziona"
			End If
			' A null or non-numeric type falls to the Else branch, which sets the type to 0.
			If IsNumeric(rd.Fields("Idtipoanagrafica").Value) = True Then
				C_tipo_contatto = rd.Fields("Idtipoanagrafica").Value
				DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
				If IsNt(C_Fornitore) = False Then
					TblInput = "select * from partitadoppia where idcontatto = " & C_Fornitore
					rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
					' If the contact has rows in partitadoppia, the combo keeps the locked colour;
					' otherwise it gets the editable colour. Its Enabled state stays False in both
					' cases.
					If rrcd1.EOF = False Then
						DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
					Else
						DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
					End If
					rrcd1.Close()
				End If

			Else
				C_tipo_contatto = 0
				DataTipoAnagr.Text = CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
				DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
			End If
			If IsNt(rd.Fields("Codicefiscale").Value) = False Then Codice_fiscale.Text = rd.Fields("Codicefiscale").Value
			If IsNt(rd.Fields("PartitaIva").Value) = False Then p_iva.Text = rd.Fields("PartitaIva").Value
			If IsNt(rd.Fields("ccorrente").Value) = False Then CCorrente.Text = rd.Fields("ccorrente").Value
			On Error Resume Next
			If IsNt(rd.Fields("Badge").Value) = False Then Badge.Text = rd.Fields("Badge").Value
			If IsNt(rd.Fields("IBAN").Value) = False Then IBAN.Text = rd.Fields("IBAN").Value
			If IsNt(rd.Fields("Intestatario").Value) = False Then Intestatario.Text = rd.Fields("Intestatario").Value
			If IsNt(rd.Fields("Banca").Value) = False Then Banca.Text = rd.Fields("Banca").Value
			If IsNt(rd.Fields("Sportello").Value) = False Then Sportello.Text = rd.Fields("Sportello").Value
			If IsNt(rd.Fields("SWIFT").Value) = False Then SWIFT.Text = rd.Fields("SWIFT").Value
			rd.Close()
		End If
	End Sub

	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.Default
		If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
		On Error Resume Next
		' The scroll position and row index are saved before anything else reads the row.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		' A row with no IdNum, such as an empty new row, is ignored.
		If IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdNum").Value) = True Then Exit Sub
		' N_riga and C_numerodistinta are set before VisualizzaDGridRow is called.
		N_riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdNum").Value
		C_numerodistinta = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("NumeroDistinta").Value
		VisualizzaDGridRow()

		DCBanca.Focus()
	End Sub

	Private Sub DataGrid1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellClick
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
		' A negative column index means a row-header click, and nothing is done for it.
		If IsDBNull(e.ColumnIndex) = True Or e.ColumnIndex < 0 Then
			'questo e' il caso del cellentering che esce senza colonna.
		Else
			Select Case (DataGrid1.Columns.Item(e.ColumnIndex).Name)
				Case "Intestatario"
					' For the named data columns, editing starts at once with the cell text
					' selected, so one click is enough to edit.
					DataGrid1.BeginEdit(True)
				Case "Sportello"
					DataGrid1.BeginEdit(True)
				Case "NumeroFattura"

					DataGrid1.BeginEdit(True)
				Case "DataFattura"

					DataGrid1.BeginEdit(True)

				Case "Description"
					DataGrid1.BeginEdit(True)

				Case "ImportoPagamento"
					DataGrid1.BeginEdit(True)

				Case "ImportoRitenuta"
					DataGrid1.BeginEdit(True)

				Case "TassoC"
					DataGrid1.BeginEdit(True)

				Case "ImportoPagamentoVal"
					DataGrid1.BeginEdit(True)

				Case "ImportoRitenutaVal"
					DataGrid1.BeginEdit(True)
				Case "ImportoPagatoVal"
					DataGrid1.BeginEdit(True)
				Case "Creditore"
					DataGrid1.BeginEdit(True)

				Case "Indirizzo"
					DataGrid1.BeginEdit(True)
				Case "Città"
					DataGrid1.BeginEdit(True)
				Case "StatoOProvincia"
					DataGrid1.BeginEdit(True)
				Case "CAP"
					DataGrid1.BeginEdit(True)

				Case "ABI"
					DataGrid1.BeginEdit(True)

				Case "Cab"
					DataGrid1.BeginEdit(True)
				Case "CCorrente"
					DataGrid1.BeginEdit(True)

				Case "Cin"
					DataGrid1.BeginEdit(True)

				Case "Iban"
					DataGrid1.BeginEdit(True)

				Case "SWIFT"
					DataGrid1.BeginEdit(True)

				Case "Banca"
					DataGrid1.BeginEdit(True)

				Case "Codicefiscale"
					DataGrid1.BeginEdit(True)

				Case "PartitaIva"
					DataGrid1.BeginEdit(True)

				Case Else
					' Any column other than "emetti" (compared ignoring case) does nothing.
					If LCase(DataGrid1.Columns.Item(e.ColumnIndex).Name) <> "emetti" Then Exit Sub
					Dim i As Integer
					i = ControllaCheckCell(DataGrid1, e.ColumnIndex)
					' A negative result from ControllaCheckCell is treated as 1.
					If i < 0 Then i = 1
					PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
					PosDgv1 = DataGrid1.CurrentRow.Index
					sql = "update FornitoriPreparaPagamentiManServer set Emetti= " & i
					sql = sql & vbCrLf & " where  IdNum=?"
					Dim Comando As New ADODB.Command
					Comando.ActiveConnection = cn
					Comando.CommandText = sql
					' IdNum is passed as a double parameter rather than joined into the SQL text.
					Comando.Parameters.Append(Comando.CreateParameter("IdNum", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("idNum").Value))
					Err.Clear()
					Comando.Execute()
					If Err.Number <> 0 Then
						MsgBox(Err.Description)
						' If the update fails, the check cell is set to (i = 0), so i = 1 shows
						' unchecked and i = 0 shows checked.
						DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item(e.ColumnIndex).Value = (i = 0)
					End If
					On Error Resume Next

			End Select
		End If
	End Sub

	Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
		Dim Errore As String = e.ToString
		' Setting ThrowException to False stops the grid's default error dialog, and the bad value
		' is not raised as an exception.
		e.ThrowException = False
	End Sub
	Private Sub DataGrid1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0


		PosDgv1 = DataGrid1.CurrentRow.Index
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		' For a row with no IdNum, N_riga and SalvaValore keep their earlier values.
		If IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdNum").Value) = True Then Exit Sub
		N_riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells.Item("IdNum").Value
		Dim DC As String
		DC = DataGrid1.Columns.Item(e.ColumnIndex).Name
		On Error Resume Next
		' SalvaValore keeps the cell's value as it was before the edit, read from the column being
		' edited on the current row.
		SalvaValore = DataGrid1.Rows.Item(PosDgv1).Cells.Item(DC).Value
	End Sub

End Class
