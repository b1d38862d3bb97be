' Loads and edits one payment batch, chosen by Id_Distinta, in a Windows form. Visualizza reads
' the batch's saved dates, copies each bank's currency onto the batch rows, fills the bank fields
' from the first matching row, and sets the foreign and SEPA checkboxes. The value-date KeyPress
' handler checks both dates, writes them to FornitoriEmettiPagamenti and
' PagamentiDistintaDefinitiva, then recalculates totals. The recordset rrcd0, the sql string and
' the fields P_Sepa, C_ContoBanca and C_valuta are shared, so each query is closed before the next
' one opens.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class PagamentiEmissione2
	Inherits System.Windows.Forms.Form
	
	Private Sub Visualizza()
		
		' Both boxes are cleared first so that only the queries below can tick them.
		CheckBox1.CheckState = 0
		CheckBox2.CheckState = 0
		
		
		' Only whether a row exists matters: any emitted row in this batch with Estero above zero
		' ticks CheckBox1.
		sql = "SELECT     " & vbCrLf
		sql = sql & vbCrLf & " Estero"
		
		sql = sql & vbCrLf & " FROM         "
		sql = sql & vbCrLf & " FornitoriEmettiPagamenti"
		sql = sql & vbCrLf & " Where  FornitoriEmettiPagamenti.Emetti = 1"

		sql = sql & vbCrLf & " AND   numerodistinta = " & Id_Distinta
		
		
		sql = sql & vbCrLf & " AND  Estero > 0"
		sql = sql & vbCrLf & "GROUP BY Estero"
		
		
		rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF = False Then
			CheckBox1.CheckState = 1
		End If
		rrcd0.Close()
		
		
		' Only the first header row is read. IdBanca is assigned without a DBNull check, unlike
		' the dates.
		sql = "SELECT     " & vbCrLf
		sql = sql & vbCrLf & " *"

		sql = sql & vbCrLf & " FROM         "
		sql = sql & vbCrLf & " PagamentiDistintaDefinitiva"
		sql = sql & vbCrLf & " Where  "

		sql = sql & vbCrLf & " numerodistinta = " & Id_Distinta
		rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF = False Then
			If IsDbNull(rrcd0.Fields("DataPresentazione").Value) = False Then
				TextBox2.Text = rrcd0.Fields("DataPresentazione").Value
			End If
			
			If IsDbNull(rrcd0.Fields("DataValuta").Value) = False Then
				TextBox1.Text = rrcd0.Fields("DataValuta").Value
			End If
			
			C_ContoBanca = rrcd0.Fields("IdBanca").Value
		End If
		
		rrcd0.Close()
		
		' A correlated subquery copies each row's bank currency from BancheSedi onto every payment
		' row in the batch. A row whose bank has no BancheSedi entry gets NULL.
		sql = "UPDATE   FornitoriEmettiPagamenti set  IdValuta = (Select IdValuta From Banchesedi where IdConto = FornitoriEmettiPagamenti.idBanca)"
		sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
		
		cn.Execute(sql)
		
		IbanSwift.Text = ""
		NomeB.Text = ""
		
		
		
		' Every selected column is also grouped, so duplicate payment rows collapse into one line
		' per bank and date combination. Only unpresented, unpaid rows of the current SEPA kind
		' are kept, and only the first row is used.
		sql = " SELECT  "
		sql = sql & vbCrLf & " FEP.IDBanca"
		sql = sql & vbCrLf & " , C.NomeConto As BLine"
		sql = sql & vbCrLf & " , C.IdConto As IdContoB"
		sql = sql & vbCrLf & " , BS.nomeconto AS NomeConto"
		sql = sql & vbCrLf & " , BS.ABI"
		sql = sql & vbCrLf & " , BS.CAB"
		sql = sql & vbCrLf & " , BS.ccorrente"
		sql = sql & vbCrLf & " , BS.cin"
		sql = sql & vbCrLf & " , BS.IBAN"
		sql = sql & vbCrLf & " , BS.Swift"
		sql = sql & vbCrLf & " , BS.IDValuta"
		sql = sql & vbCrLf & " , BS.IDSede"
		sql = sql & vbCrLf & " , FEP.DataPresentazione"
		sql = sql & vbCrLf & " , FEP.DataValuta"
		sql = sql & vbCrLf & " , FEP.PagInEuro"
		sql = sql & vbCrLf & " , FEP.Estero"
		sql = sql & vbCrLf & " , FEP.Sepa"
		sql = sql & vbCrLf & " FROM  "
		sql = sql & vbCrLf & " FornitoriEmettiPagamenti FEP "
		sql = sql & vbCrLf & " INNER JOIN conti C ON FEP.IDBanca = C.IdConto "
		sql = sql & vbCrLf & " INNER JOIN BancheSedi BS ON C.IdConto = BS.IDConto"
		sql = sql & vbCrLf & " WHERE  Presentata=0 "
		sql = sql & vbCrLf & " AND  Pagato=0 "

		sql = sql & vbCrLf & " AND   numerodistinta = " & Id_Distinta
		' The current P_Sepa value picks which rows are read. The row read below can then set
		' P_Sepa again.
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND  Sepa = 1"
		Else
			sql = sql & vbCrLf & " AND  Sepa = 0"
		End If
		
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " FEP.IDBanca"
		sql = sql & vbCrLf & " , C.NomeConto"
		sql = sql & vbCrLf & " , C.IdConto"
		sql = sql & vbCrLf & " , BS.nomeconto"
		sql = sql & vbCrLf & " , BS.ABI"
		sql = sql & vbCrLf & " , BS.CAB"
		sql = sql & vbCrLf & " , BS.ccorrente"
		sql = sql & vbCrLf & " , BS.cin"
		sql = sql & vbCrLf & " , BS.IBAN"
		sql = sql & vbCrLf & " , BS.Swift"
		sql = sql & vbCrLf & " , BS.IDValuta"
		sql = sql & vbCrLf & " , BS.IDSede"
		sql = sql & vbCrLf & " , FEP.DataPresentazione"
		sql = sql & vbCrLf & " , FEP.DataValuta"
		sql = sql & vbCrLf & " , FEP.PagInEuro"
		sql = sql & vbCrLf & " , FEP.Estero"
		sql = sql & vbCrLf & " , FEP.Sepa"
		
		' Only errors from here on reach Errore. It shows the message, closes the recordset if
		' open and leaves the sub.
		On Error GoTo Errore
		With rrcd0
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				
				If IsDbNull(rrcd0.Fields("Iban").Value) = False Then
					IbanSwift.Text = rrcd0.Fields("Iban").Value
				End If
				If IsDbNull(rrcd0.Fields("Swift").Value) = False Then
					SWIFT.Text = rrcd0.Fields("Swift").Value
				End If
				' This overrides the tick from the first query. CheckBox1 is ticked again only by
				' an Estero row here or by the currency check further down.
				CheckBox1.CheckState = 0
				' Sepa is checked before Estero, and Estero is read only for non-SEPA rows. When
				' neither is true, P_Sepa keeps its old value.
				If rrcd0.Fields("Sepa").Value = True Then
					CheckBox2.CheckState = 1
					CheckSepa.CheckState = 1
					P_Sepa = True
				Else
					If rrcd0.Fields("Estero").Value = True Then
						CheckBox1.CheckState = 1
						P_Sepa = False
					End If
				End If
				
				If IsDbNull(rrcd0.Fields("ccorrente").Value) = False Then
					CCorr.Text = rrcd0.Fields("ccorrente").Value
				End If
				
				If IsDbNull(rrcd0.Fields("NomeConto").Value) = False Then
					NomeB.Text = rrcd0.Fields("NomeConto").Value
				End If
				
				If IsDbNull(rrcd0.Fields("DataPresentazione").Value) = False Then
					
					TextBox2.Text = rrcd0.Fields("DataPresentazione").Value
				End If
				
				If IsDbNull(rrcd0.Fields("DataValuta").Value) = False Then
					TextBox1.Text = rrcd0.Fields("DataValuta").Value
				End If
				
				If IsDbNull(rrcd0.Fields("BLine").Value) = False Then
					Combo1.Text = rrcd0.Fields("BLine").Value
				End If
				' Through the join, IdContoB equals FEP.IDBanca, so this replaces the header's
				' IdBanca with the bank of the row shown.
				C_ContoBanca = rrcd0.Fields("IdContoB").Value
				
				
			End If
			.Close()
		End With
		
		
		' The currency lookup runs only when IsNt is False for C_ContoBanca. When no BancheSedi
		' row is found, C_valuta keeps its earlier value.
		If Not IsNt(C_ContoBanca) Then
			sql = "SELECT     "
			
			sql = sql & vbCrLf & " *"
			
			sql = sql & vbCrLf & " FROM         "
			sql = sql & vbCrLf & " BancheSedi"
			
			sql = sql & vbCrLf & " Where  "

			
			sql = sql & vbCrLf & " IdConto = " & C_ContoBanca
			
			rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd0.EOF = False Then
				C_valuta = rrcd0.Fields("Idvaluta").Value
			End If
			rrcd0.Close()
			
			If IsNt(C_valuta) Then
				C_valuta = 1001
			End If
			
		End If
		' Any positive currency other than 1001 ticks CheckBox1. For example, 1002 ticks it, while
		' 1001 and 0 leave it as it is.
		If C_valuta <> 1001 And C_valuta > 0 Then
			CheckBox1.CheckState = 1
		End If
		
		' TabPage2 is only ever enabled here, once a value date is shown. It is never disabled.
		If Not IsNt(TextBox1.Text) Then
			TabPage2.Enabled = True
		End If
		Exit Sub
Errore: 
		MsgBox(Err.Description)
		If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()
	End Sub
	
	
	
	''' <summary>
	''' Selects the whole text on entry, so typing replaces the old date.
	''' </summary>
	Private Sub TextBox1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox1.Enter
		With TextBox1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Only Enter (13) and Tab (9) act. Marking them handled keeps the key out of the text.
	''' Afterwards the code uses Val_Data as the formatted date and valida as the check result.
	''' </summary>
	Private Sub TextBox1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Val_Data = TextBox1.Text
			Formatta_data(Val_Data, valida)
			If valida = False Then
				With TextBox1
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
					.Focus()
				End With
			Else
				TextBox1.Text = Val_Data
				' Only the database writes and later steps are covered by this handler. An invalid
				' date is handled above by reselecting the text.
				On Error GoTo Errore
				If Not IsNt(TextBox2.Text) Then
					' The year may be at most one past the current year. For example, in year Y a
					' date in Y+1 passes and one in Y+2 is cleared. Exiting here also skips saving
					' the value date and recalculating the totals.
					If VB.Year(TextBox2.Text) > VB.Year(Today) + 1 Then
						MsgBox(S_WrongDate())
						TextBox2.Text = ""
						Exit Sub
					End If
					' Both tables get the same date. Presentata = 0 limits the change to
					' unpresented rows, so presented payments keep their dates.
					sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
					sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
					sql = sql & vbCrLf & " AND Presentata =0"
					
					cn.Execute(sql)
					
					sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
					sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
					sql = sql & vbCrLf & " AND Presentata =0"
					
					cn.Execute(sql)
					
				End If
				If Not IsNt(TextBox1.Text) Then
					If VB.Year(TextBox1.Text) > VB.Year(Today) + 1 Then
						MsgBox(S_WrongDate())
						TextBox1.Text = ""
						Exit Sub
					End If
					sql = "Update FornitoriEmettiPagamenti SET DataValuta=" & StringaData(TextBox1.Text)
					sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
					sql = sql & vbCrLf & " AND Presentata =0"
					
					cn.Execute(sql)
					
					sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox1.Text)
					sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
					sql = sql & vbCrLf & " AND Presentata =0"
					
					cn.Execute(sql)
				End If
				
				' Totals are recalculated only after both dates are stored. The command buttons
				' are enabled only here.
				CalcolaTotale()
				
				Command2.Enabled = True
				Button1.Enabled = True
				
				TextBox1.Focus()
			End If
		End If
		Exit Sub
' Updates that ran before the error are not undone. Only the message is shown.
Errore: 
		MsgBox(Err.Description)
	End Sub
	
	
	''' <summary>
	''' Same select-all on entry as the value-date box.
	''' </summary>
	Private Sub IbanSwift_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IbanSwift.Enter
		With IbanSwift
			.Select(0, Len(.Text))
		End With
	End Sub
	
End Class
