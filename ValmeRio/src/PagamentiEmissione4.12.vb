' Lets the user review rows of a payment batch in DataGrid1 and writes changes straight to the
' database through the shared connection cn. Double-clicking a row stores its IdNum in N_Riga and
' its batch number in C_numerodistinta. The grid's scroll and row positions are kept in PosStart1
' and PosDgv1, which are refreshed on double-click, on begin-edit and when the Emetti check cell
' is toggled. Double-clicks and row-header clicks hand off to VisualizzaDGridRow. Visualizza fills
' the detail controls with the bank account named by C_Conto, and Button6 stamps dates onto the
' unpresented rows of batch Id_Distinta through the parameterised helper EseguiConData.
Partial Friend Class PagamentiEmissione4
	Inherits System.Windows.Forms.Form
	
	' ___ conto
	' ___ stato
	' ___ Id Sede del conto
	' ___ Id della Distinta
	' ___ Numero fattura
   
   Private Sub Visualizza()
      ' Only the first row of the result is read. The IdSede, state and first Iban reads run
      ' before On Error Resume Next, so an error in them ends the procedure. After that, any
      ' failing assignment is skipped and its control keeps its previous text.
      Dim rd As New ADODB.Recordset
      rd.Open("SELECT * from BancheSedi where IdConto=" & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      
      
      C_sedeCom = rd.Fields("IdSede").Value
      ' C_Stato is first taken from the site through F_StatoSede. The IDStato read further down
      ' overwrites it, so this value survives only if that read fails and is skipped.
      C_Stato = F_StatoSede(C_sedeCom)
      If Not IsNt(rd.Fields("Iban").Value) Then DIban.Text = rd.Fields("Iban").Value
      On Error Resume Next
      If Not IsNt(rd.Fields("ccorrente").Value) Then DCCorr.Text = rd.Fields("ccorrente").Value
      On Error Resume Next
      If Not IsNt(rd.Fields("IBAN").Value) Then DIban.Text = rd.Fields("IBAN").Value
      If Not IsNt(rd.Fields("nomeconto").Value) Then NomeBD.Text = rd.Fields("nomeconto").Value
      If Not IsNt(rd.Fields("SWIFT").Value) Then DSwift.Text = rd.Fields("SWIFT").Value
      On Error Resume Next
      ' The site's city is looked up by idSede in ElencoSedi and shown as the combo's text.
      ComboSede.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_sedeCom)
      Intestatario.Text = rd.Fields("Intestatario").Value
      Citta.Text = rd.Fields("Citta").Value
      
      C_Stato = rd.Fields("IDStato").Value
      ' The state description comes from Stati using whichever C_Stato value is left at this
      ' point.
      DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
      
      rd.Close()
      
   End Sub
   Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
      On Error Resume Next
      
      Cursor = Cursors.Default
      
      ' ___ Ricordo la riga su cui mi trovo
      If IsNt(DataGrid1.Rows.Count) Then Exit Sub
      PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
      PosDgv1 = DataGrid1.CurrentRow.Index
      If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdNum").Value) Then Exit Sub
      ' Azzera runs only after the IdNum check, so double-clicking a row without IdNum leaves the
      ' current detail as it was.
      Azzera()
      
      N_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdNum").Value
      C_numerodistinta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroDistinta").Value
      
      
      VisualizzaDGridRow()
      DCBanca.Focus()
   End Sub
	
	''' <summary>
	''' Either text box may be left empty to skip its part. A bad TextBox1 date exits before
	''' TextBox3 is looked at. A bad TextBox3 date exits after the TextBox1 updates have already
	''' run, so those stay written.
	''' </summary>
	Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
      If Not IsNt(TextBox1.Text) Then
         ' Only the year is checked. In year Y, dates up to Y+1 pass, Y+2 is rejected, and past
         ' dates are accepted. Text that does not convert to a date is rejected the same way.
         If Not IsDate(TextBox1.Text) OrElse Year(TextBox1.Text) > Year(Today) + 1 Then
            MsgBox(S_WrongDate)
            TextBox1.Text = ""
            Exit Sub
         End If
         ' The same date is written as presentation, invoice and max-invoice date, in both
         ' FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva, on rows with Presentata = 0.
         ' The date goes in as the single ? parameter, while the batch number is concatenated into
         ' the text.
         sql = "Update FornitoriEmettiPagamenti SET DataPresentazione= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Presentata =0"
         EseguiConData(sql, CDate(TextBox1.Text))
         
         sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Presentata =0"
         EseguiConData(sql, CDate(TextBox1.Text))
         
         sql = "Update FornitoriEmettiPagamenti SET DataFattura= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Presentata =0"
         EseguiConData(sql, CDate(TextBox1.Text))
         
         sql = "Update PagamentiDistintaDefinitiva  SET DataFattura= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Presentata =0"
         EseguiConData(sql, CDate(TextBox1.Text))
         
         sql = "Update FornitoriEmettiPagamenti SET MaxDataFattura= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Presentata =0"
         EseguiConData(sql, CDate(TextBox1.Text))
         
         sql = "Update PagamentiDistintaDefinitiva  SET MaxDataFattura= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Presentata =0"
         EseguiConData(sql, CDate(TextBox1.Text))
      End If
      If Not IsNt(TextBox3.Text) Then
         
         
         If Not IsDate(TextBox3.Text) Then
            MsgBox(S_WrongDate)
            TextBox3.Text = ""
            Exit Sub
         End If
         ' Only PagamentiDistintaDefinitiva gets the value date, and only on rows with Sepa = 1
         ' and Emetti = 1 that are still unpresented.
         sql = "Update PagamentiDistintaDefinitiva  SET DataValuta= ?"
         sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
         sql = sql & vbCrLf & " AND Sepa = 1"
         sql = sql & vbCrLf & " AND   Emetti =1 "
         sql = sql & vbCrLf & " AND   Presentata =0 "
         EseguiConData(sql, CDate(TextBox3.Text))
      End If
      
	End Sub
	
	''' <summary>
	''' Runs Testo on cn with Valore bound as one positional adDate input parameter, so it suits
	''' statements with a single ? placeholder. Errors from Execute reach the caller.
	''' </summary>
	Private Sub EseguiConData(ByVal Testo As String, ByVal Valore As Date)
		Dim cmd As New ADODB.Command
		cmd.ActiveConnection = cn
		cmd.CommandText = Testo
		cmd.Parameters.Append(cmd.CreateParameter("Data", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInput, , Valore))
		cmd.Execute()
	End Sub
	
	''' <summary>
	''' A click on the row header (negative column index) shows the row and moves focus to DCBanca.
	''' Clicking a listed column opens the cell for editing at once. Of the other columns, only the
	''' Emetti check column acts, and its new state is saved immediately.
	''' </summary>
	Private Sub DataGrid1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellClick
		Dim Valore As Integer
      On Error Resume Next
      If DataGrid1 Is Nothing Then Exit Sub
      If IsNt(DataGrid1.Rows.Count) Then Exit Sub
      If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then
         VisualizzaDGridRow()
         DCBanca.Focus()
         Exit Sub
      End If
		Select Case DataGrid1.Columns.Item(e.ColumnIndex).Name
			Case "Intestatario" : DataGrid1.BeginEdit(True)
			Case "Sportello" : DataGrid1.BeginEdit(True)
         Case "NumeroFattura" : DataGrid1.BeginEdit(True)
         Case "DataFattura" : DataGrid1.BeginEdit(True)
         Case "Description" : DataGrid1.BeginEdit(True)
         Case "ImportoPagamento" : DataGrid1.BeginEdit(True)
         Case "ImportoRitenuta" : DataGrid1.BeginEdit(True)
         Case "TassoC" : DataGrid1.BeginEdit(True)
         Case "ImportoPagamentoVal" : DataGrid1.BeginEdit(True)
         Case "ImportoRitenutaVal" : DataGrid1.BeginEdit(True)
         Case "ImportoPagatoVal" : DataGrid1.BeginEdit(True)
         Case "Creditore" : DataGrid1.BeginEdit(True)
         Case "Indirizzo" : DataGrid1.BeginEdit(True)
         Case "Città" : DataGrid1.BeginEdit(True)
         Case "StatoOProvincia" : DataGrid1.BeginEdit(True)
         Case "CAP" : DataGrid1.BeginEdit(True)

         Case "ABI" : DataGrid1.BeginEdit(True)
			Case "Cab" : DataGrid1.BeginEdit(True)
         Case "CCorrente" : DataGrid1.BeginEdit(True)
         Case "Cin" : DataGrid1.BeginEdit(True)
         Case "Iban" : DataGrid1.BeginEdit(True)
         Case "SWIFT" : DataGrid1.BeginEdit(True)
         Case "Banca" : DataGrid1.BeginEdit(True)
         Case "Codicefiscale" : DataGrid1.BeginEdit(True)
         Case "PartitaIva" : DataGrid1.BeginEdit(True)
         Case Else
            ' The Emetti column is matched case-insensitively. A negative result from
            ' ControllaCheckCell, such as -1, is stored as 1, so the saved flag is never negative.
            If LCase(DataGrid1.Columns.Item(e.ColumnIndex).Name) = "emetti" Then
               Valore = ControllaCheckCell(DataGrid1, e.ColumnIndex)
               If Valore < 0 Then Valore = 1
               If DataGrid1.CurrentRow Is Nothing Then Exit Sub
               PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
               PosDgv1 = DataGrid1.CurrentRow.Index
               ' The flag is written to FornitoriPreparaPagamentiManServer by the row's idNum, not
               ' to the tables Button6 updates. Ridimensiona, RidimensioBanche and CalcolaTotali
               ' then run in that order after the write.
               sql = "update FornitoriPreparaPagamentiManServer set Emetti= " & Valore
               sql = sql & vbCrLf & " where  IdNum=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idNum").Value
               cn.Execute(sql)
               
               Ridimensiona()
               RidimensioBanche()
               CalcolaTotali()
            End If
		End Select
	End Sub
	
   ''' <summary>
   ''' TraduciFormPagamentiEmissione4 runs once, when the form loads and before it is first shown.
   ''' </summary>
   Private Sub PagamentiEmissione4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      TraduciFormPagamentiEmissione4()
	End Sub
	''' <summary>
	''' Setting ThrowException to False stops the grid from raising its default exception for a cell
	''' value it cannot format or parse, so such errors are ignored.
	''' </summary>
	Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
		Dim Messaggio As String
		Messaggio = e.ToString
		e.ThrowException = False
	End Sub
	
   ''' <summary>
   ''' Keeps the scroll offset, current row and the row's IdNum in N_Riga. It also stores the cell's
   ''' value before editing in SalvaValore for other code in the form. Rows without IdNum return
   ''' before SalvaValore is set, so it keeps the value from the previous edit.
   ''' </summary>
   Private Sub DataGrid1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
		
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdNum").Value) Then Exit Sub
		N_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdNum").Value
		Dim Coll As String
		Coll = DataGrid1.Columns(e.ColumnIndex).Name
      ' From here errors are skipped, so a failing read leaves SalvaValore unchanged.
      On Error Resume Next
      SalvaValore = DataGrid1.Rows(PosDgv1).Cells(Coll).Value
      Select Case Coll
			Case "DataPresentazione" : DataGrid1.BeginEdit(True)
         Case "Description" : DataGrid1.BeginEdit(True)
         Case "Intestatario" : DataGrid1.BeginEdit(True)
         Case "Indirizzo" : DataGrid1.BeginEdit(True)
         Case "Città" : DataGrid1.BeginEdit(True)
         Case "StatoOProvincia" : DataGrid1.BeginEdit(True)
         Case "CAP" : DataGrid1.BeginEdit(True)
         Case "Iban" : DataGrid1.BeginEdit(True)
         Case "CCorrente" : DataGrid1.BeginEdit(True)
         Case "SWIFT" : DataGrid1.BeginEdit(True)
         Case "Banca" : DataGrid1.BeginEdit(True)
			Case "Sportello" : DataGrid1.BeginEdit(True)
         Case "Codicefiscale" : DataGrid1.BeginEdit(True)
         Case Else
		End Select
		
	End Sub
	
End Class
