' Code-behind for an annual forecast form backed by the Previsionaleanno table, where each row
' holds twelve monthly amounts, an exchange rate (tasso), a currency, a resource id and a seat id
' for the project in Id_Progetto. CalcolaQuote totals the converted amounts per resource, and for
' seats above 1, then turns each total into a percentage of the activity budget. Salvataggio
' writes a complete row including months and carry-overs, while SalvataggioDettagli writes only
' the header fields and then resets the detail boxes. Both saves share the recordset rrcd1 on
' connection cn and refresh the screen afterwards. Month boxes confirm on Enter or Tab, recompute
' the year total through TotAnnuo and pass focus on.
Imports ADODB
Partial Friend Class Gestione_PrevisionaleAnno
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs one aggregate query per output box on a single recordset: each sums, over the project's
	''' rows, the twelve months divided by tasso. A row with months totalling 1200 and tasso 1.2
	''' adds 1000. The box-to-resource mapping is not sequential: Quota0←1, Quota1←6, Quota2←3,
	''' Quota3←4, Quota4←2, Quota5←5, Quota6←7.
	''' </summary>
	Private Sub CalcolaQuote()
		Dim rs As ADODB.Recordset
		
		rs = New ADODB.Recordset
		' rs1 refers to the same object as rs, so each Open must follow the previous Close or
		' ADODB raises an error because the recordset is already open.
		Dim rs1 As ADODB.Recordset = rs
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " " & " And  "
		sql = sql & vbCrLf & " idrisorsa = 1"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' SUM over no matching rows returns one row holding Null, so the Null test is what sends
		' an empty resource to the "0,00" fallback.
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota0.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota0.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idrisorsa = 6"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota1.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota1.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idrisorsa = 3"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota2.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota2.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idrisorsa = 4"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota3.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota3.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idrisorsa = 2"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota4.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota4.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idrisorsa = 5"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota5.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota5.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & " idrisorsa = 7"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			Quota6.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			Quota6.Text = "0,00"
		End If
		rs1.Close()
		
		sql = "SELECT "
		sql = sql & vbCrLf & " sum ((mese1+mese2+mese3+mese4+mese5+mese6+mese7+mese8+mese9+mese10+mese11+mese12)/tasso) AS Quota"
		sql = sql & vbCrLf & " FROM Previsionaleanno as B "
		sql = sql & vbCrLf & " where idproposta = " & Id_Progetto
		sql = sql & vbCrLf & " and "
		' This filter ignores idrisorsa, so the same rows can also be counted in the per-resource
		' quotas above.
		sql = sql & vbCrLf & " idsedecompetenza >1"
		rs1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rs1.EOF And Not IsNt(rs1.Fields("Quota").Value) Then
			QuotaLoco0.Text = FormatNumber(rs1.Fields("Quota").Value, 2)
		Else
			QuotaLoco0.Text = "0,00"
		End If
		rs1.Close()
		
		rs1 = Nothing
		
		' Each percentage is quota × 100 / budget, rounded to three decimals; for example,
		' 2.500,00 on a budget of 10.000 gives 25,000. The "+ 0" leaves values unchanged. The
		' "0,00" fallbacks read back as zero through CDbl only where the locale uses a comma as
		' its decimal separator.
		If Not IsNt(s_budget_attività.Text) Then
			Percen0.Text = FormatNumber((CDbl(Quota0.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			Percen1.Text = FormatNumber((CDbl(Quota1.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			Percen2.Text = FormatNumber((CDbl(Quota2.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			Percen3.Text = FormatNumber((CDbl(Quota3.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			Percen4.Text = FormatNumber((CDbl(Quota4.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			Percen5.Text = FormatNumber((CDbl(Quota5.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			Percen6.Text = FormatNumber((CDbl(Quota6.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
			QuotaLoco1.Text = FormatNumber((CDbl(QuotaLoco0.Text) + 0) * 100 / (CDbl(s_budget_attività.Text) + 0), 3)
		End If
	End Sub
	
	''' <summary>
	''' Returns the detail area to a new-entry state and restores the project's report currency,
	''' both as an id and as the text shown in the two currency boxes. C_Conto is deliberately kept,
	''' unlike in Azzera.
	''' </summary>
	Private Sub AzzeraDettaglio()
		C_Autonumber = 0
		C_periodo = 0
		Combo5.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
		DCValute.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
		C_Valuta = F_ValutaReport(Id_Progetto)
		C_tipocontributo = 0
		Mese0.Text = "0,00"
		Mese1.Text = "0,00"
		Mese2.Text = "0,00"
		Mese3.Text = "0,00"
		Mese4.Text = "0,00"
		Mese5.Text = "0,00"
		Mese6.Text = "0,00"
		Mese7.Text = "0,00"
		Mese8.Text = "0,00"
		Mese9.Text = "0,00"
		Mese10.Text = "0,00"
		Mese11.Text = "0,00"
		TotaleBudget.Text = 0
		DCAttivita.Text = ""
		DCBItem.Text = ""
		DCTipoContributo.Text = ""
	End Sub
	
	''' <summary>
	''' Clears the account and the totals and zeroes the months, but leaves C_Autonumber, the
	''' currency and the activity text as they are.
	''' </summary>
	Private Sub Azzera()
		C_Conto = 0
		DCBItem.Text = ""
		TotaleBudget.Text = ""
		TotaleAnno.Text = ""
		TotaleBudget.Text = ""
		Mese0.Text = "0,00"
		Mese1.Text = "0,00"
		Mese2.Text = "0,00"
		Mese3.Text = "0,00"
		Mese4.Text = "0,00"
		Mese5.Text = "0,00"
		Mese6.Text = "0,00"
		Mese7.Text = "0,00"
		Mese8.Text = "0,00"
		Mese9.Text = "0,00"
		Mese10.Text = "0,00"
		Mese11.Text = "0,00"
	End Sub
	
	''' <summary>
	''' If no currency is set, the default is restored and focus moves to the currency box, and
	''' nothing is saved on that call. Otherwise an account and an activity text are required. No
	''' month or carry-over fields are written here.
	''' </summary>
	Private Sub SalvataggioDettagli()
		
		If IsNt(C_Valuta) Then
			Combo5.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
			DCValute.Text = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
			C_Valuta = F_ValutaReport(Id_Progetto)
			DCValute.Focus()
		ElseIf IsNt(C_Conto) Then 
			Exit Sub
			
		ElseIf IsNt(C_Valuta) Then 
			
			Exit Sub
		ElseIf IsNt(DCAttivita.Text) Then 
			
			Exit Sub
		Else
			' With an id, only that row is loaded for editing. Without one, the whole table is
			' opened just to append a new row.
			If Not IsNt(C_Autonumber) Then
				TblOutput = "select * from Previsionaleanno  where idautonumber =" & C_Autonumber
			Else
				TblOutput = "select * from Previsionaleanno"
			End If
			rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' Until the row is written, any error cancels the pending write and stops the save.
			On Error GoTo L0
			If Not IsNt(C_Autonumber) Then
				' If the id matches no row, MoveFirst raises an error and control passes to L0.
				rrcd1.MoveFirst()
			Else
				rrcd1.AddNew()
			End If
			' When no resource has been chosen, resource 1 is stored.
			If IsNt(C_tipocontributo) Then
				C_tipocontributo = 1
			End If
			
			rrcd1.Fields("idProposta").Value = Id_Progetto
			rrcd1.Fields("DescrizioneAttività").Value = DCAttivita.Text
			rrcd1.Fields("idconto").Value = C_Conto
			rrcd1.Fields("Tasso").Value = TCambio
			rrcd1.Fields("IdValuta").Value = C_Valuta
			
			rrcd1.Fields("idRisorsa").Value = C_tipocontributo
			rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
			rrcd1.Update()
			Close_rrcd()
			' From here on, errors are ignored, so a failure while refreshing the screen neither
			' reports nor undoes the row already written.
			On Error Resume Next
			
			' AzzeraDettaglio keeps C_Conto, so the check below sees the account just saved and
			' reopens its detail.
			AzzeraDettaglio()
			Calcola_totali()
			
			CaricaAttività()
			On Error Resume Next
			Ridimensiona()
			CaricaAttività()
			
			If Not IsNt(C_Conto) Then
				On Error Resume Next
				VisualizzaDettaglio()
			End If
			
			Exit Sub
' The error is shown first. Resume L1 then clears the error state, and the cleanup runs under
' Resume Next so that CancelUpdate or Close on a recordset in the wrong state does not raise
' again.
L0: 
			MsgBox(Err.Description)
			Resume L1
L1: 
			On Error Resume Next
			rrcd1.CancelUpdate()
			rrcd1.Close()
		End If
	End Sub
	
	''' <summary>
	''' Full save of one forecast row, including year, recovery account, the twelve months and the
	''' Precedente/Successivo carry-overs. It needs an activity text.
	''' </summary>
	Private Sub Salvataggio()
		If IsNt(DCAttivita.Text) Then
			Exit Sub
		End If
		' Empty month and carry-over boxes are written back as zero first, as a confirmed month does.
		TotAnnuo()
		
		' If no row has this idautonumber, the set is empty and a new row is appended; otherwise
		' the matching row is overwritten.
		TblOutput = "select * from Previsionaleanno  where idautonumber =" & C_Autonumber
		rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		On Error GoTo L0
		If rrcd1.EOF Then
			rrcd1.AddNew()
		End If
		
		If IsNt(C_tipocontributo) Then
			C_tipocontributo = 1
		End If
		
		rrcd1.Fields("idProposta").Value = Id_Progetto
		rrcd1.Fields("DescrizioneAttività").Value = DCAttivita.Text
		rrcd1.Fields("idconto").Value = C_Conto
		rrcd1.Fields("idcontoRec").Value = C_ContoRec
		rrcd1.Fields("Anno").Value = anno.Text
		rrcd1.Fields("IdValuta").Value = C_Valuta
		rrcd1.Fields("Tasso").Value = TCambio
		
		' The boxes are offset by one from the columns: Mese0 goes to column Mese1, and so on up
		' to Mese11 going to Mese12. Text is assigned as-is and converted by the provider.
		rrcd1.Fields("Mese1").Value = Mese0.Text
		rrcd1.Fields("Mese2").Value = Mese1.Text
		rrcd1.Fields("Mese3").Value = Mese2.Text
		rrcd1.Fields("mese4").Value = Mese3.Text
		rrcd1.Fields("Mese5").Value = Mese4.Text
		rrcd1.Fields("Mese6").Value = Mese5.Text
		rrcd1.Fields("Mese7").Value = Mese6.Text
		rrcd1.Fields("Mese8").Value = Mese7.Text
		rrcd1.Fields("Mese9").Value = Mese8.Text
		rrcd1.Fields("Mese10").Value = Mese9.Text
		rrcd1.Fields("Mese11").Value = Mese10.Text
		rrcd1.Fields("Mese12").Value = Mese11.Text
		
		rrcd1.Fields("Precedente").Value = Precedente.Text
		rrcd1.Fields("Successivo").Value = Successivo.Text
		
		rrcd1.Fields("idRisorsa").Value = C_tipocontributo
		rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza
		rrcd1.Update()
		
		rrcd1.Close()
		On Error Resume Next
		' The account and row id are cleared so that the next entry is saved as a new row.
		C_Conto = 0
		C_Autonumber = 0
		Calcola_totali()
		CaricaAttività()
		
		Exit Sub
L0: 
		MsgBox(Err.Description)
		Resume L1
L1: 
		On Error Resume Next
		rrcd1.CancelUpdate()
		rrcd1.Close()
	End Sub
	
	''' <summary>
	''' Selecting the whole text on entry lets a typed amount replace the old one.
	''' </summary>
	Private Sub Mese0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese0.Enter
		With Mese0
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) confirms the month: the text goes through ControllaVirgola via
	''' ImportoConVirgola and is formatted to two decimals, while an empty box becomes a formatted
	''' zero. The year total is then recalculated and focus moves to Mese1. Other keys pass through
	''' unchanged.
	''' </summary>
	Private Sub Mese0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese0.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(Mese0.Text) Then
				ImportoConVirgola = Mese0.Text
				Call ControllaVirgola(ImportoConVirgola)
				Mese0.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Mese0.Text = FormatNumber(0, 2)
			End If
			TotAnnuo()
			Mese1.Focus()
		End If
		' The character is written back unchanged. Handled is set only when KeyAscii is 0, which
		' nothing in this handler does.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Mese1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese1.Enter
		With Mese1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Same confirm logic as Mese0_KeyPress, moving on to Mese2.
	''' </summary>
	Private Sub Mese1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(Mese1.Text) Then
				ImportoConVirgola = Mese1.Text
				Call ControllaVirgola(ImportoConVirgola)
				Mese1.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Mese1.Text = FormatNumber(0, 2)
			End If
			TotAnnuo()
			Mese2.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Mese2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese2.Enter
		With Mese2
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Same confirm logic as Mese0_KeyPress, moving on to Mese3.
	''' </summary>
	Private Sub Mese2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(Mese2.Text) Then
				ImportoConVirgola = Mese2.Text
				Call ControllaVirgola(ImportoConVirgola)
				Mese2.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Mese2.Text = FormatNumber(0, 2)
			End If
			TotAnnuo()
			Mese3.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
