' Handles edits in the payment grid (DataGrid1) and clicks in the bank grid (DataGrid2). An edited
' payment cell is written back to its own FornitoriPreparaPagamentiManServer row by IdNum.
' Supplier-detail columns, Creditore and Banca are also copied by IdFornitore to
' FornitoriEmettiPagamenti and Contatti. DataGrid1_CellBeginEdit stores the pre-edit value in
' SalvaValore, and this code puts it back when an edit is empty, an invalid date or fails. A click
' on a bank row sets C_BancaFiltra and either opens one of a few editable columns or refreshes
' through Ridimensiona and RidimensionaCsv.
Partial Friend Class PagamentiEmissione3
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Saves a finished DataGrid1 edit and restores SalvaValore when the new value is empty, an
	''' invalid date or fails to save.
	''' </summary>
	Private Sub DataGrid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
		Dim DataValida As Boolean
		If DataGrid1 Is Nothing Then Exit Sub
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idnum").Value) Then Exit Sub
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		Dim NomeColonna As String = DataGrid1.Columns(e.ColumnIndex).Name
		Dim PosColonna As Integer = e.ColumnIndex
		If IsNt(NomeColonna) Then Exit Sub
		N_riga = DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
		Dim Valore As String = ""
		' A DBNull cell leaves Valore as "", so it is treated as empty below.
		If Not IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeColonna).Value) Then
			Valore = DataGrid1.Rows(PosDgv1).Cells(NomeColonna).Value
		End If
		' An emptied cell gets its pre-edit value back, and nothing is written.
		If IsNt(Valore) Then
			DataGrid1.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
			SalvaValore = ""
		Else
			' From here any failure jumps to errore, which shows the message and puts SalvaValore
			' back into the cell.
			On Error GoTo errore
			' Numeric text outside the registry columns is passed through a Double, so the
			' normalised form is saved; for example "007" becomes "7".
			If IsNumeric(Valore) And Not ColonnaAnagrafica(NomeColonna) Then
				Dim Numero As Double = Valore
				Valore = Numero
			End If
			' The numeric value is written to this row only, through the shared rrcd1 recordset,
			' and the handler ends. A numeric Banca or Creditore value therefore skips the copying
			' below.
			If IsNumeric(Valore) And Not ColonnaAnagrafica(NomeColonna) Then
				Dim cr As ADODB.Recordset = rrcd1
				sql = "Select  " & NomeColonna & " from FornitoriPreparaPagamentiManServer"
				sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
				cr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				cr.Fields(0).Value = Valore

				cr.Update()
				cr.Close()
				SalvaValore = ""
				Valore = 0
				Exit Sub
			End If

			' Formatta_data checks the date. Only a valid date is written, formatted by
			' StringaData; an invalid one restores the old value.
			If NomeColonna = "DataFattura" Then
				If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeColonna).Value) Then
					DataGrid1.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
					SalvaValore = ""
					Exit Sub
				End If
				If IsNt(Valore) Then
					DataGrid1.Rows(PosDgv1).Cells(NomeColonna).Value = SalvaValore
					PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
					PosDgv1 = 0
					PosDgv1 = DataGrid1.CurrentRow.Index
					SalvaValore = ""
					N_riga = 0
					Exit Sub
				End If
				Val_Data = Valore
				Formatta_data(Val_Data, DataValida)
				If DataValida = False Then
					DataGrid1.Rows(PosDgv1).Cells(PosColonna).Value = SalvaValore
					PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
					PosDgv1 = 0
					PosDgv1 = DataGrid1.CurrentRow.Index
					SalvaValore = ""
					N_riga = 0
					Exit Sub
				Else
					If NomeColonna = "DataFattura" Then
						sql = "Update FornitoriPreparaPagamentiManServer Set "
						sql = sql & vbCrLf & " DataFattura = " & StringaData(Val_Data)
						sql = sql & vbCrLf & "where IdNum = " & N_riga
						cn.Execute(sql)
					End If
					SalvaValore = ""
					Valore = 0
					N_riga = 0
					Exit Sub
				End If
			End If
			' Every other column is first saved to this row by IdNum, and Creditore goes into the
			' Nomesocietà column.
			Dim cr1 As ADODB.Recordset = rrcd1

			If NomeColonna = "Creditore" Then
				sql = "Select Nomesocietà from FornitoriPreparaPagamentiManServer"
				sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
				cr1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				cr1.Fields(0).Value = Valore

				cr1.Update()
				cr1.Close()
			Else
				sql = "Select  " & NomeColonna & " from FornitoriPreparaPagamentiManServer"
				sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
				cr1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				cr1.Fields(0).Value = Valore

				cr1.Update()
				cr1.Close()
			End If
			cr1 = Nothing

			' If VerificaIban accepts the Iban, the row's bank fields are filled from P_Cin,
			' P_Abi, P_Cab and P_CCorr as they stand after the check. Cin is always written, the
			' others only when not empty, and the form's CCorr box also shows P_CCorr.
			If NomeColonna = "Iban" Then
				Dim cr As ADODB.Recordset = rrcd1
				sql = "Select  " & NomeColonna & " from FornitoriPreparaPagamentiManServer"
				sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value
				cr.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				cr(0).Value = Valore
				cr.Update()
				cr.Close()
				cr = Nothing
				If VerificaIban(Valore) Then
					CCorr.Text = P_CCorr
					Dim cr3 As ADODB.Recordset = rrcd1
					sql = "Select  * from FornitoriPreparaPagamentiManServer"
					sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(PosDgv1).Cells("IdNum").Value

					cr3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
					cr3("Cin").Value = P_Cin
					If Not IsNt(P_Abi) Then cr3("ABI").Value = P_Abi
					If Not IsNt(P_Cab) Then cr3("Cab").Value = P_Cab
					If Not IsNt(P_CCorr) Then cr3("CCorrente").Value = P_CCorr
					cr3.Update()
					cr3.Close()
					cr3 = Nothing


				End If
			End If
			' These 13 columns, the same ones ColonnaAnagrafica lists, are copied by IdFornitore
			' to every prepared row of that supplier, to its issued rows not yet presented, and to
			' the contact itself. "not Presentata=1" also skips rows whose Presentata is null.
			If NomeColonna = "Intestatario" Or NomeColonna = "Sportello" Or NomeColonna = "Indirizzo" _
					Or NomeColonna = "Città" Or NomeColonna = "StatoOProvincia" Or NomeColonna = "CAP" Or NomeColonna = "ABI" Or NomeColonna = "Cab" Or NomeColonna = "CCorrente" _
					Or NomeColonna = "Cin" Or NomeColonna = "SWIFT" Or NomeColonna = "Codicefiscale" _
					Or NomeColonna = "PartitaIva" Then
				On Error GoTo errore
				sql = "UPDATE FornitoriPreparaPagamentiManServer SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				cn.Execute(sql)

				sql = "UPDATE FornitoriEmettiPagamenti SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				sql = sql & vbCrLf & " And not Presentata=1"
				cn.Execute(sql)
				sql = "UPDATE Contatti SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdContatto=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				cn.Execute(sql)
				SalvaValore = ""
				Valore = 0
			End If
			' Creditore is saved as NomeSocietà in the same three tables.
			If NomeColonna = "Creditore" Then
				NomeColonna = "NomeSocietà"
				sql = "UPDATE FornitoriPreparaPagamentiManServer SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				cn.Execute(sql)

				sql = "UPDATE FornitoriEmettiPagamenti SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				sql = sql & vbCrLf & " And not Presentata=1"
				cn.Execute(sql)

				sql = "UPDATE Contatti SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdContatto=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				cn.Execute(sql)
			End If

			' Banca takes the same three-table path under its own column name.
			If NomeColonna = "Banca" Then
				sql = "UPDATE FornitoriPreparaPagamentiManServer SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				cn.Execute(sql)

				sql = "UPDATE FornitoriEmettiPagamenti SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdFornitore=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				sql = sql & vbCrLf & " And not Presentata=1"
				cn.Execute(sql)

				sql = "UPDATE Contatti SET " & NomeColonna & " ='" & Replace(Valore, "'", "''") & "'"
				sql = sql & vbCrLf & " where  IdContatto=" & DataGrid1.Rows(PosDgv1).Cells("IdFornitore").Value
				cn.Execute(sql)
			End If
			' The scroll and row positions are stored again just before Ridimensiona is called.
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			Valore = ""
			SalvaValore = ""
			Ridimensiona()
			Exit Sub
' Reached only through On Error GoTo. It restores the edited column by index and clears
' SalvaValore and N_riga.
errore:
			MsgBox(Err.Description)
			DataGrid1.Rows(PosDgv1).Cells(PosColonna).Value = SalvaValore
			SalvaValore = ""
			N_riga = 0
		End If
	End Sub

	''' <summary>
	''' Lists the supplier-detail columns whose text is kept exactly as typed. A CAP such as "00184"
	''' looks numeric and would otherwise be saved as 184.
	''' </summary>
	Private Function ColonnaAnagrafica(ByVal NomeColonna As String) As Boolean
		Select Case NomeColonna
			Case "Intestatario", "Sportello", "Indirizzo", "Città", "StatoOProvincia", "CAP", "ABI", "Cab", "CCorrente", _
					"Cin", "SWIFT", "Codicefiscale", "PartitaIva"
				Return True
		End Select
		Return False
	End Function

	''' <summary>
	''' As with DataGrid1, the data error is swallowed rather than thrown.
	''' </summary>
	Private Sub DataGrid2_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
		Dim errore As String = e.ToString
		e.ThrowException = False
	End Sub

	''' <summary>
	''' Each click first resets C_BancaFiltra to 0 and calls Azzera. The filter is set again only
	''' when the click lands on a real column of a row with an IdBanca.
	''' </summary>
	Private Sub DataGrid2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid2.CellClick
		On Error Resume Next
		If DataGrid2 Is Nothing Then Exit Sub
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
		If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdBanca").Value) Then Exit Sub
		C_BancaFiltra = 0
		Azzera()
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = DataGrid2.CurrentRow.Index
		' A click with no column (index below 0) leaves the filter at 0.
		If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then
			Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = DataGrid2.CurrentRow.Index
		Dim NomeColonna As String = DataGrid2.Columns(e.ColumnIndex).Name
		Dim PosColonna As Integer = e.ColumnIndex
		Dim Valore As String = ""
		' SalvaValore is the same field the DataGrid1 edits use, so it now holds this bank cell's
		' value.
		SalvaValore = DataGrid2.Rows(PosDgv2).Cells(NomeColonna).Value
		Cursor = System.Windows.Forms.Cursors.Default
		' The editable columns CodiceSia, MioIBAN, MIOSWIFT and MioCCorrente open for typing and
		' set the filter. They return before Ridimensiona runs.
		If NomeColonna = "CodiceSia" Then
			DataGrid2.BeginEdit(True)
			C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
			Exit Sub
		End If
		' DataPresentazione opens for editing only when its current value passes as a date;
		' otherwise the handler returns with the filter still 0.
		If NomeColonna = "DataPresentazione" Then
			Val_Data = DataGrid2.Rows(PosDgv2).Cells("DataPresentazione").Value
			Formatta_data(Val_Data, Valida)
			If Not IsDate(Val_Data) Then Exit Sub
			DataGrid2.BeginEdit(True)
			C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
			Exit Sub
		End If
		If NomeColonna = "MioIBAN" Then
			DataGrid2.BeginEdit(True)
			C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value

			Exit Sub
		End If
		If NomeColonna = "MIOSWIFT" Then
			DataGrid2.BeginEdit(True)
			C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
			Exit Sub
		End If
		If NomeColonna = "MioCCorrente" Then
			DataGrid2.BeginEdit(True)
			C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value

			Exit Sub
		End If
		' Any other column selects the bank as the filter and refreshes through Ridimensiona and
		' RidimensionaCsv.
		On Error Resume Next
		C_BancaFiltra = DataGrid2.Rows(PosDgv2).Cells("IdBanca").Value
		Ridimensiona()
		RidimensionaCsv()
	End Sub

End Class
