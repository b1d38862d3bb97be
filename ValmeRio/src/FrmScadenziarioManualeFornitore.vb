' Records how one bank transaction (the partitadoppia entry for Id_Transizione) pays off a
' supplier's instalment rows in the fornitoripagamenti table. Loading the form clears leftover
' manual rows for the transaction, then Visualizza_movimento reads the transaction, Calcola_totali
' works out what is still to allocate, and Ridimensiona fills DataGrid2. Double-clicking a row
' runs Visualizza, which copies that instalment into the text boxes. Pressing Enter or Tab in
' ImportoRataPagato runs Salvataggio, which marks the row paid, splits it, or inserts a
' free-standing payment row. The steps share module fields (C_Pagamento, C_Debito, the running
' totals) and the globals Id_Cliente and Id_Transizione.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Imports ADODB
Imports VB = Microsoft.VisualBasic
Friend Class FrmScadenziarioManualeFornitore
	Inherits System.Windows.Forms.Form
	
	
	Dim C_Saldo As Decimal
	Dim AccontoPrecedente As Decimal
	
	Dim Command02 As SqlCommand = New SqlCommand
	''' <summary>
	''' PosDgv2 holds the current row index and PosStart2 the first visible row, both captured
	''' before a reload; Ridimensiona scrolls back to PosStart2 after rebinding.
	''' </summary>
	Dim PosDgv2 As Integer
	Dim PosStart2 As Integer
	''' <summary>
	''' Receives the text of every query loaded into DataGrid2, so it always holds the last one.
	''' </summary>
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' idDebito of the instalment being worked on. Visualizza takes it from the grid and
	''' Salvataggio's split branch takes it from the database row; Azzera sets it to 0. When set,
	''' Salvataggio recounts the instalments of that debt.
	''' </summary>
	Dim C_Debito As Double
	Dim NumeroRigaTemp As Double
	Dim Importo_Adesso As Double
	Dim Rata_Pagato As Double
	Dim Totale_Pagamento As Double
	''' <summary>
	''' Copied from the TotaleRegistrato label whenever ImportoRataPagato gets focus.
	''' </summary>
	Dim Totale_Registrato As Double
	Dim Rata_Precedente As Double
	''' <summary>
	''' Amount left due after a partial payment. It is the row's old ImportoPagamento minus the
	''' amount just paid, and it becomes a new open row.
	''' </summary>
	Dim Importo_Residuo As Double
	Dim ImportoConVirgola As String
	''' <summary>
	''' Id of the schedule row chosen in the grid, or that row's IDPagamento when the id cell fails
	''' the IsNt check. Azzera sets it to 0, and that sends the next save into the branch that
	''' inserts a new row.
	''' </summary>
	Dim C_Pagamento As Double
	Dim N_riga As Double
	Dim sql3 As String
	''' <summary>
	''' Both table names are assigned only in the Load handler, and every query in the form
	''' concatenates them, so Load must run before any other method.
	''' </summary>
	Dim NomeTabella As String
	Dim NomeTabellaTotali As String
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
	
	''' <summary>
	''' Works out ResiduoPagato, the part of the transaction total not yet allocated to instalments,
	''' and TotaleRegistrato, the part already allocated. It then puts the caret in
	''' ImportoRataPagato ready for typing.
	''' </summary>
	Private Sub Calcola_totali()
		
		On Error Resume Next
		
		Totale_Pagamento = 0
		
		ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
		
		' When the IsNt check holds for Id_Transizione, nothing is queried and both residual and
		' total stay at 0.00.
		If IsNothing.IsNt(Id_Transizione) Then Exit Sub
		
		' Sums ImportoPagato over every row tied to this transaction. Grouping by the single
		' filtered id gives at most one result row.
		sql3 = "SELECT SUM(ImportoPagato) as Totale_Registrato, SUM(ImportoPagamento) as Pagamento"
		sql3 = sql3 & " From " & NomeTabella
		sql3 = sql3 & " Where idtransazione = " & Id_Transizione
        sql3 &= " group by idtransazione"

		
		rrcd23.Open(sql3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		TotaleRegistrato.Text = FormatNumber(0, 2)
		
		Totale_Pagamento = 0
		ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
		
		' The transaction total comes from the TotalePagamento text box, which
		' Visualizza_movimento fills first.
		If Not IsNothing.IsNt(TotalePagamento.Text) Then
			Totale_Pagamento = CDbl(TotalePagamento.Text) + 0
		End If
		
		If Not IsNothing.IsNt(ImportoPagatoPrecedente.Text) And Not IsNothing.IsNt(C_Pagamento) Then
			Rata_Precedente = CDbl(ImportoPagatoPrecedente.Text) + 0
		Else
			Rata_Precedente = 0
		End If
		
		If Not IsNothing.IsNt(ImportoRataPagato.Text) Then
			Importo_Adesso = CDbl(ImportoRataPagato.Text) + 0
		Else
			Importo_Adesso = 0
		End If
		
		
		' Residual = transaction total − amount already registered. For example, a total of
		' 1,000.00 with 600.00 registered shows 400.00. With no rows the whole total is still to
		' allocate.
		If Not rrcd23.EOF And Not rrcd23.BOF Then
			ResiduoPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)
			
			If Not IsNothing.IsNt(rrcd23.Fields("Totale_Registrato").Value) Then
				TotaleRegistrato.Text = FormatNumber(rrcd23.Fields("Totale_Registrato").Value, 2)
			End If
			
			Rata_Pagato = Importo_Adesso + 0
			ResiduoPagato.Text = FormatNumber(Totale_Pagamento - rrcd23.Fields("Totale_Registrato").Value, 2)
			
		Else
			ResiduoPagato.Text = FormatNumber(Totale_Pagamento, 2)
		End If
		rrcd23.Close()
		
		' Defaults the instalment counters to "1" so the save never writes blank RataNr or NrRate
		' values.
		If IsNothing.IsNt(RataNr.Text) Then
			RataNr.Text = "1"
		End If
		
		If IsNothing.IsNt(NrRate.Text) Then
			NrRate.Text = "1"
		End If
		
		' Moving focus here raises ImportoRataPagato_Enter if the box was not focused, and that
		' handler may pre-fill the amount from ResiduoPagato.
		ImportoRataPagato.Focus()
		ImportoRataPagato.SelectionStart = 0
		ImportoRataPagato.SelectionLength = Len(ImportoRataPagato.Text)
	End Sub
	
	
	''' <summary>
	''' Writes the amount in ImportoRataPagato against the schedule and then reloads the form. It
	''' has three outcomes: insert a new payment row, mark an existing instalment paid, or split it
	''' into a paid part and an open remainder.
	''' </summary>
	Private Sub Salvataggio()
		
		' An empty amount stops the save before any database work.
		If IsNothing.IsNt(ImportoRataPagato.Text) Then
			MsgBox(S_NonCompleto())
			ImportoRataPagato.Focus()
			Exit Sub
		End If
		
		
		On Error Resume Next
		
		On Error Resume Next
		'correggo ed aggiorno il debito di riferimento
		
		If IsNothing.IsNt(C_Pagamento) Then
			
			' No row is selected, so a free-standing payment row is appended. It has no debt
			' (idDebito 0) and is tied to this transaction. These rows are the ones the Load
			' handler and Command1 delete.
			sql = " select * from " & NomeTabella
			rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
			On Error Resume Next
			rrcd1.Fields("idFornitore").Value = Id_Cliente
			rrcd1.Fields("NrRate").Value = NrRate.Text
			' The row's iddata takes the payment date, while its DataPagato column takes the
			' transaction date shown in DataEmissione.
			rrcd1.Fields("iddata").Value = DataPagato.Text
			rrcd1.Fields("DataPagato").Value = DataEmissione.Text
			
			If Not IsNothing.IsNt(DataScadenza.Text) Then
				rrcd1.Fields("DataPagamento").Value = DataScadenza.Text
			Else
				rrcd1.Fields("DataPagamento").Value = DataPagato.Text
			End If
			
			rrcd1.Fields("IDPagamento").Value = C_Pagamento
			rrcd1.Fields("idDebito").Value = 0
			rrcd1.Fields("RataNr").Value = RataNr.Text
			rrcd1.Fields("Note").Value = Descrizione.Text
			If IsNothing.IsNt(rrcd1.Fields("Note").Value) Then rrcd1.Fields("Note").Value = "Saldo fattura"
			' With ImportoPagamento 0 and ImportoPagato equal to the amount, the row's Saldo is
			' the negative amount. Because that is non-zero, the grid filter keeps listing it.
			rrcd1.Fields("ImportoPagamento").Value = 0
			rrcd1.Fields("ImportoPagato").Value = FormatNumber(ImportoRataPagato.Text, 2, TriState.False)
			rrcd1.Fields("idtransazione").Value = Id_Transizione
			rrcd1.Update()
			
		Else
			
			' A row is selected, so it is reopened by its id for editing.
			sql = " select * from " & NomeTabella & " where  id = " & C_Pagamento
			rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			
			' Exact payment of a row not yet tied to this transaction: the instalment is fully
			' paid and now belongs to this transaction.
			If rrcd1.Fields("ImportoPagamento").Value = CDbl(ImportoRataPagato.Text) + 0 And Not rrcd1.Fields("idtransazione").Value = Id_Transizione Then
				rrcd1.Fields("ImportoPagato").Value = ImportoRataPagato.Text
				rrcd1.Fields("idtransazione").Value = Id_Transizione
				rrcd1.Fields("DataPagato").Value = DataPagato.Text
				rrcd1.Update()
			Else
				
				' The row is already tied to this transaction, so its paid amount is simply
				' overwritten.
				If IsNothing.IsNt(rrcd1.Fields("ImportoPagamento").Value) And rrcd1.Fields("idtransazione").Value = Id_Transizione Then
					rrcd1.Fields("ImportoPagato").Value = ImportoRataPagato.Text
					rrcd1.Fields("idtransazione").Value = Id_Transizione
					rrcd1.Fields("DataPagato").Value = DataPagato.Text
					rrcd1.Update()
				Else
					
					
					' Partial payment: the selected row shrinks to the amount paid, and the
					' difference goes to a new open row.
					rrcd1.Fields("DataPagato").Value = DataPagato.Text
					rrcd1.Fields("ImportoPagato").Value = ImportoRataPagato.Text
					
					
					Importo_Residuo = 0
					' Example: an instalment of 500.00 paid with 200.00 leaves Importo_Residuo =
					' 300.00. The row becomes 200.00 due and 200.00 paid.
					Importo_Residuo = rrcd1.Fields("ImportoPagamento").Value - rrcd1.Fields("ImportoPagato").Value
					rrcd1.Fields("ImportoPagamento").Value = rrcd1.Fields("ImportoPagato").Value
					rrcd1.Fields("idtransazione").Value = Id_Transizione
					rrcd1.Update()
					
					' Debt id and invoice number are read before AddNew so the remainder row can
					' inherit them.
					C_Debito = rrcd1.Fields("idDebito").Value
					Dim NumeroFattura As String
					NumeroFattura = rrcd1.Fields("NumeroFattura").Value
					If Not IsNothing.IsNt(Importo_Residuo) Then
						rrcd1.AddNew()
						rrcd1.Fields("idFornitore").Value = Id_Cliente
						rrcd1.Fields("NrRate").Value = NrRate.Text
						rrcd1.Fields("iddata").Value = DataPagato.Text
						If Not IsNothing.IsNt(DataScadenza.Text) Then
							rrcd1.Fields("DataPagamento").Value = DataScadenza.Text
						Else
							rrcd1.Fields("DataPagamento").Value = DataEmissione.Text
						End If
						
						rrcd1.Fields("IDPagamento").Value = C_Pagamento
						
						rrcd1.Fields("RataNr").Value = RataNr.Text
						rrcd1.Fields("Note").Value = Descrizione.Text
						If IsNothing.IsNt(rrcd1.Fields("Note").Value) Then rrcd1.Fields("Note").Value = "Saldo fattura"
						' The remainder is rounded to two decimals and starts unpaid.
						rrcd1.Fields("ImportoPagamento").Value = Math.Round(Importo_Residuo, 2)
						rrcd1.Fields("ImportoPagato").Value = 0
						rrcd1.Fields("idDebito").Value = C_Debito
						' idtransazione 0 leaves the remainder open, so the grid's second filter
						' still lists it and a later save can pay it.
						rrcd1.Fields("idtransazione").Value = 0
						rrcd1.Fields("NumeroFattura").Value = NumeroFattura
						rrcd1.Update()

					End If
				End If
			End If
		End If
		
		rrcd1.Close()
		
		
		On Error Resume Next
		' After a split the debt has one more row. This counts all rows sharing C_Debito and
		' writes that count into nrrate on each of them. For example, a debt of 3 instalments
		' split once becomes 4.
		If Not IsNothing.IsNt(C_Debito) Then
			
			sql = " select"

            sql &= ControlChars.CrLf & " count(IdDebito) as NumeroRate"
            sql &= ControlChars.CrLf & " from " & NomeTabella

            sql &= ControlChars.CrLf & " GROUP BY IdDebito"

            sql &= ControlChars.CrLf & " Having (((idDebito) =  " & C_Debito & "))"
			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rrcd0.MoveFirst()
			NrRate.Text = rrcd0.Fields("NumeroRate").Value
			sql = "Update " & NomeTabella & " set nrrate = " & Format(NrRate.Text) & " where idDebito = " & C_Debito
			EseguiSqlComm(sql)
			rrcd0.Close()
		End If
		
		' Clears the selection state before the reload so the next save starts from the insert
		' branch unless a row is chosen again.
		Azzera()
		Visualizza_movimento()
	End Sub
	
	''' <summary>
	''' Returns the input area to a fresh state. The dates copy DataPagato, the counters go back to
	''' 1, the amounts to 0.00, and the selected row and debt ids to 0.
	''' </summary>
	Private Sub Azzera()
		
		On Error Resume Next
		C_Pagamento = 0
		DataEmissione.Text = DataPagato.Text
		DataScadenza.Text = DataPagato.Text
		
		RataNr.Text = "1"
		NrRate.Text = "1"
        ImportoRata.Text = FormatNumber(0, 2)
		ImportoRataPagato.Text = FormatNumber(0, 2)
		ImportoPagatoPrecedente.Text = FormatNumber(0, 2)
		
		AccontoPrecedente = 0
		C_Pagamento = 0
		C_Debito = 0
	End Sub
	
	''' <summary>
	''' Undoes every allocation made for this transaction, after confirmation, and then rebuilds the
	''' grid.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		On Error Resume Next
		
		
		

		' The five language globals are filled before S_Ask is called to ask the question.
		ITA = "Azzero i pagamenti caricati adesso?"
		ENG = "Reset payments ?"
		ESP = "Reset pagos ?"
		POR = "Reset pagamentos ?"
		FRA = "Reset paiements ?"
		
        If MsgBox(S_Ask(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            'Primo caso
            ' The DELETE statement conflicted with the REFERENCE constraint "FK_FornitoriPagamenti_FornitoriDebiti". The conflict occurred in database "FINANZA", table "dbo.FornitoriPagamenti", column 'IdDebito'.
            sql = "delete from  " & NomeTabella
            ' Removes the free-standing payment rows (IdDebito 0 or null) that Salvataggio
            ' inserted for this transaction.
            sql &= ControlChars.CrLf & " where (idTransazione = " & Id_Transizione
            sql &= ControlChars.CrLf & " and  IdDebito = 0)"
            sql &= ControlChars.CrLf & " or (idTransazione = " & Id_Transizione
            sql &= ControlChars.CrLf & " and  IdDebito is null)"


            EseguiSqlComm(sql)


            ' Instalment rows that belong to a debt are kept but released: their paid amount is
            ' zeroed and they are detached from the transaction, which reopens them.
            sql = "update " & NomeTabella & " set ImportoPagato = 0,"
            sql &= ControlChars.CrLf & " idTransazione = 0,  datapagato = null"
            sql &= ControlChars.CrLf & " where idTransazione = " & Id_Transizione
            EseguiSqlComm(sql)

            rrcd8.MoveFirst()

            Ridimensiona()

            ' Running totals are zeroed so Visualizza_movimento recomputes them from the cleaned
            ' table.
            Totale_Pagamento = 0
            Totale_Registrato = 0
            Rata_Pagato = 0
            Rata_Precedente = 0
            Importo_Adesso = 0
            Importo_Residuo = 0

            Visualizza_movimento()


            ' Same grid query as in Ridimensiona, loaded again directly into DataGrid2.
            sql = "SELECT    "


            sql &= NomeTabella & ".ID,   "
            sql &= NomeTabella & ".IdDebito,  "
            sql &= NomeTabella & ".IdFornitore,  "
            sql &= ControlChars.CrLf & " contatti.NomeSocietà,"

            sql &= NomeTabella & ".NRrate,  "
            sql &= NomeTabella & ".RataNr,  "
            sql &= NomeTabella & ".IdData,  "
            sql &= NomeTabella & ".DataPagamento AS Scadenza,"
            sql &= NomeTabella & ".DataPagato AS Pagato,"

            sql &= NomeTabella & ".ImportoPagamento ,  "
            sql &= NomeTabella & ".ImportoPagato, "
            sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "
            sql &= NomeTabella & ".IdPagamento,"
            sql &= NomeTabella & ".idtransazione, "
            sql &= ControlChars.CrLf & " " & NomeTabellaTotali & ".Descrizione,"
            sql &= NomeTabella & ".note"
            sql &= ControlChars.CrLf & " FROM  " & NomeTabella
            sql &= ControlChars.CrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "

            sql &= ControlChars.CrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "


            sql &= ControlChars.CrLf & " where "
            sql &= NomeTabella & ".idFornitore = " & Id_Cliente

            sql &= ControlChars.CrLf & " and "

            sql &= ControlChars.CrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"


            sql &= ControlChars.CrLf & " and "

            sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
            sql &= ControlChars.CrLf & " or "

            sql &= NomeTabella & ".idFornitore = " & Id_Cliente
            sql &= ControlChars.CrLf & " and "

            sql &= ControlChars.CrLf & "  (" & NomeTabella & ".idtransazione =0"

            sql &= ControlChars.CrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"


            sql &= ControlChars.CrLf & " ORDER BY "
            sql &= NomeTabella & ".DataPagamento,"
            sql &= NomeTabella & ".DataPagato,"
            sql &= NomeTabella & ".IdData,  "
            sql &= NomeTabella & ".RataNr  "

            Apri_Cs()
            Scadenze = New DataTable

            Command02 = cs.CreateCommand()
            Command02.CommandText = sql
            StringaExportDataGrid2 = Command02.CommandText

            Scadenze.Clear()
            Scadenze.Load(Command02.ExecuteReader())
            Command02.Dispose()

            Dim bs As BindingSource
            With DataGrid2
                .InitializeLifetimeService()
                bs = New BindingSource(Scadenze, Nothing)

                .ReadOnly = False
                .DataSource = bs

                If (.DataSource IsNot Nothing) Then
                    For Each ax As DataGridViewColumn In .Columns
                        ' Each header is wrapped in an auto-filter header cell, and the cell font
                        ' is set at 10.2 pixels.
                        ax.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(ax.HeaderCell)

                        ax.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                    Next
                End If
                .RowTemplate.Height = 19
            End With

            Cs_close(cs, Command02)

            DataGrid2.ReadOnly = True
            If IsNothing.IsNt(DataGrid2.Rows.Count) Then

                On Error Resume Next

                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                PosDgv2 = 0
                PosDgv2 = DataGrid2.CurrentRow.Index

                ' Second load of the same filter, this time ordered by IdData first.
                sql = "SELECT    "


                sql &= NomeTabella & ".ID,   "
                sql &= NomeTabella & ".IdDebito,  "
                sql &= NomeTabella & ".IdFornitore,  "
                sql &= ControlChars.CrLf & " contatti.NomeSocietà,"

                sql &= NomeTabella & ".NRrate,  "
                sql &= NomeTabella & ".RataNr,  "
                sql &= NomeTabella & ".IdData,  "
                sql &= NomeTabella & ".DataPagamento AS Scadenza,"
                sql &= NomeTabella & ".DataPagato AS Pagato,"

                sql &= NomeTabella & ".ImportoPagamento ,  "
                sql &= NomeTabella & ".ImportoPagato, "
                sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "
                sql &= NomeTabella & ".IdPagamento,"
                sql &= NomeTabella & ".idtransazione, "
                sql &= ControlChars.CrLf & " " & NomeTabellaTotali & ".Descrizione,"
                sql &= NomeTabella & ".note"
                sql &= ControlChars.CrLf & " FROM  " & NomeTabella
                sql &= ControlChars.CrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "

                sql &= ControlChars.CrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "


                sql &= ControlChars.CrLf & " where "
                sql &= NomeTabella & ".idFornitore = " & Id_Cliente

                sql &= ControlChars.CrLf & " and "

                sql &= ControlChars.CrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"


                sql &= ControlChars.CrLf & " and "

                sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
                sql &= ControlChars.CrLf & " or "

                sql &= NomeTabella & ".idFornitore = " & Id_Cliente
                sql &= ControlChars.CrLf & " and "

                sql &= ControlChars.CrLf & "  (" & NomeTabella & ".idtransazione =0"

                sql &= ControlChars.CrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"


                sql &= ControlChars.CrLf & " ORDER BY "
                sql &= NomeTabella & ".IdData,  "
                sql &= NomeTabella & ".DataPagamento ,"
                sql &= NomeTabella & ".DataPagato,"
                sql &= NomeTabella & ".RataNr  "

                Apri_Cs()
                Scadenze = New DataTable

                Command02 = cs.CreateCommand()
                Command02.CommandText = sql
                StringaExportDataGrid2 = Command02.CommandText

                Scadenze.Clear()
                Scadenze.Load(Command02.ExecuteReader())
                Command02.Dispose()

                With DataGrid2
                    .InitializeLifetimeService()
                    .ReadOnly = False
                    .DataSource = bs

                    If (.DataSource IsNot Nothing) Then
                        For Each ax As DataGridViewColumn In .Columns
                            ax.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(ax.HeaderCell)

                            ax.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                        Next
                    End If
                    .RowTemplate.Height = 19
                End With

                Cs_close(cs, Command02)

                DataGrid2.ReadOnly = True

            End If
        End If

        ' The final Ridimensiona applies the column headers, widths and formats that the direct
        ' loads above do not set.
        Ridimensiona()
	End Sub
	
	''' <summary>
	''' Automatic allocation. With customer, total, date and transaction all present, it calls
	''' Registra_Pagamento once for each partitadoppia row of this transaction. The form closes
	''' whether or not anything ran.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim Risultato As Boolean
		If Not IsNothing.IsNt(Id_Cliente) Then
			If Not IsNothing.IsNt(TotalePagamento.Text) Then
				If Not IsNothing.IsNt(DataPagato.Text) Then
					If Not IsNothing.IsNt(Id_Transizione) Then
						
						' Registra_Pagamento receives its inputs through these globals, so they
						' are set immediately before each call.
						ScadenziarioYN = False
						sql = "SELECT  * from partitadoppia"
						sql = sql & vbCrLf & " where idtransizione = " & Id_Transizione
						rcTemp.Open(sql, cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
						
						If Not rcTemp.EOF Then
							Do While Not rcTemp.EOF
								ImportoDebito = CDec(TotalePagamento.Text)
								NomeTabellaRate = "FornitoriPagamenti"
								TabRate = "FornitoriRatePagamenti"
								Risultato = False

                                Registra_Pagamento(Risultato)
								rcTemp.MoveNext()
							Loop 
						End If
						rcTemp.Close()
						
					End If
				End If
			End If
		End If
		
		Me.Close()
		
	End Sub

	Private Sub DataGrid1_Click()
		Visualizza_movimento()
	End Sub
	
	''' <summary>
	''' Selects the double-clicked instalment for payment. It keeps the scroll position for the
	''' reload and fills the input boxes.
	''' </summary>
	Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
		On Error Resume Next
		If IsNothing.IsNt(DataGrid2.Rows.Count) Then
			Exit Sub
		End If
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = 0
		PosDgv2 = DataGrid2.CurrentRow.Index
		
		Visualizza()
		Calcola_totali()
	End Sub
	
	''' <summary>
	''' Loads the bank transaction into the header fields, then recomputes totals and reloads the
	''' grid.
	''' </summary>
	Private Sub Visualizza_movimento()

        N_riga = 0
		
		On Error Resume Next
		
		DataCombo1.Text = RagioneSociale(Id_Cliente)
		Totale_Pagamento = CDbl(FormatNumber(TotalePagamento.Text, 2))

        Dim rs As Recordset = New Recordset

        rs.Open("select * from partitadoppia where idtransazione= " & Id_Transizione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		If Not rs.EOF Then
			DataEmissione.Text = rs.Fields("dataTransazione").Value
			' The payment total is deposits minus withdrawals. For example, eurodepositi 1,500 and
			' europrelievi 300 give 1,200.00.
			TotalePagamento.Text = FormatNumber(rs.Fields("eurodepositi").Value - rs.Fields("europrelievi").Value, 2)
			Descrizione.Text = rs.Fields("Description").Value
			DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Cliente)
		End If
		
		rs.Close()
		rs = Nothing
		
		Calcola_totali()
		
		Ridimensiona()
		
	End Sub
	
	''' <summary>
	''' Translates the captions, fixes the table names, purges free-standing rows left for this
	''' transaction by an earlier session, and shows the transaction.
	''' </summary>
	Private Sub FrmScadenziarioManualeFornitore_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormFrmScadenziarioManualeFornitore()
		On Error Resume Next
		
		NomeTabella = "fornitoripagamenti"
		NomeTabellaTotali = "fornitoridebiti"
		' Same delete as Command1: only rows without a debt are removed, so instalments belonging
		' to a debt stay intact.
		sql = "delete from  " & NomeTabella
        sql &= ControlChars.CrLf & " where (idTransazione = " & Id_Transizione
        sql &= ControlChars.CrLf & " and  IdDebito = 0)"
        sql &= ControlChars.CrLf & " or (idTransazione = " & Id_Transizione
        sql &= ControlChars.CrLf & " and  IdDebito is null)"
        EseguiSqlComm(sql)
		Totale_Pagamento = 0
		Totale_Registrato = 0
		Rata_Pagato = 0
		Rata_Precedente = 0
		Importo_Adesso = 0
		Importo_Residuo = 0
		
		Visualizza_movimento()

		
	End Sub
	
	''' <summary>
	''' Reloads DataGrid2 with the supplier's schedule and applies the column layout, then returns
	''' to the previous scroll position.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next
		
		
		sql = "SELECT    "


        sql &= NomeTabella & ".ID,   "
        sql &= NomeTabella & ".IdDebito,  "
        sql &= NomeTabella & ".IdFornitore,  "
        sql &= ControlChars.CrLf & " contatti.NomeSocietà,"

        sql &= NomeTabella & ".NRrate,  "
        sql &= NomeTabella & ".RataNr,  "
        sql &= NomeTabella & ".IdData,  "
        sql &= NomeTabella & ".DataPagamento AS Scadenza,"
        sql &= NomeTabella & ".DataPagato AS Pagato,"
		
        sql &= NomeTabella & ".ImportoPagamento ,  "
        sql &= NomeTabella & ".ImportoPagato, "
        sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "
        sql &= NomeTabella & ".IdPagamento,"
        sql &= NomeTabella & ".idtransazione, "
        sql &= ControlChars.CrLf & " " & NomeTabellaTotali & ".Descrizione,"
        sql &= NomeTabella & ".note"
        sql &= ControlChars.CrLf & " FROM  " & NomeTabella
        sql &= ControlChars.CrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "

        sql &= ControlChars.CrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "
		
		
		' AND binds tighter than OR, so a row is listed in two cases. The first is a row of this
		' supplier with a non-null amount and a non-zero Saldo. The second is a row of this
		' supplier that is either open (idtransazione 0) or tied to this transaction.
		sql &= ControlChars.CrLf & " where "
        sql &= NomeTabella & ".idFornitore = " & Id_Cliente

        sql &= ControlChars.CrLf & " and "

        sql &= ControlChars.CrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"

		
		sql &= ControlChars.CrLf & " and "
		
        sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
        sql &= ControlChars.CrLf & " or "


        sql &= NomeTabella & ".idFornitore = " & Id_Cliente
        sql &= ControlChars.CrLf & " and "

        sql &= ControlChars.CrLf & "  (" & NomeTabella & ".idtransazione =0"

        sql &= ControlChars.CrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"


        ' The first load orders by due date, then payment date, issue date and instalment number.
        sql &= ControlChars.CrLf & " ORDER BY "
        sql &= NomeTabella & ".DataPagamento,"
        sql &= NomeTabella & ".DataPagato,"
        sql &= NomeTabella & ".IdData,  "
        sql &= NomeTabella & ".RataNr  "
		
		Apri_Cs()
		Scadenze = New DataTable
		
		Command02 = cs.CreateCommand()
		Command02.CommandText = sql
		StringaExportDataGrid2 = Command02.CommandText
		
		Scadenze.Clear()
		Scadenze.Load(Command02.ExecuteReader())
		Command02.Dispose()
		
		Dim bs As BindingSource
		With DataGrid2
			.InitializeLifetimeService()
			bs = New BindingSource(Scadenze, Nothing)
			
			.ReadOnly = False
			.DataSource = bs


            If Not (.DataSource Is Nothing) Then
                For Each ax As DataGridViewColumn In .Columns
                    ax.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(ax.HeaderCell)

                    ax.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next
            End If
			
			.RowTemplate.Height = 19
		End With
		
		Cs_close(cs, Command02)
		
		
		DataGrid2.ReadOnly = True
		' With rows present, the query is run a second time ordered by IdData first.
		If IsNothing.IsNt(DataGrid2.Rows.Count) Then
			
			On Error Resume Next
			
			PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
			PosDgv2 = 0
			PosDgv2 = DataGrid2.CurrentRow.Index
			sql = "SELECT    "


            sql &= NomeTabella & ".ID,   "
            sql &= NomeTabella & ".IdDebito,  "
            sql &= NomeTabella & ".IdFornitore,  "
            sql &= ControlChars.CrLf & " contatti.NomeSocietà,"

            sql &= NomeTabella & ".NRrate,  "
            sql &= NomeTabella & ".RataNr,  "
            sql &= NomeTabella & ".IdData,  "
            sql &= NomeTabella & ".DataPagamento AS Scadenza,"
            sql &= NomeTabella & ".DataPagato AS Pagato,"

            sql &= NomeTabella & ".ImportoPagamento ,  "
            sql &= NomeTabella & ".ImportoPagato, "
            sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) As Saldo, "
            sql &= NomeTabella & ".IdPagamento,"
            sql &= NomeTabella & ".idtransazione, "
            sql &= ControlChars.CrLf & " " & NomeTabellaTotali & ".Descrizione,"
            sql &= NomeTabella & ".note"
            sql &= ControlChars.CrLf & " FROM  " & NomeTabella
            sql &= ControlChars.CrLf & " left JOIN " & NomeTabellaTotali & " ON " & NomeTabella & ".iddebito = " & NomeTabellaTotali & ".IdDebito "

            sql &= ControlChars.CrLf & " INNER JOIN contatti ON " & NomeTabella & ".IdFornitore = contatti.IdContatto "


            sql &= ControlChars.CrLf & " where "
            sql &= NomeTabella & ".idFornitore = " & Id_Cliente

            sql &= ControlChars.CrLf & " and "

            sql &= ControlChars.CrLf & " Not " & NomeTabella & ".ImportoPagamento Is Null"


            sql &= ControlChars.CrLf & " and "

            sql &= ControlChars.CrLf & " (" & NomeTabella & ".ImportoPagamento - " & NomeTabella & ".importoPagato) <>0 "
            sql &= ControlChars.CrLf & " or "

            
            sql &= NomeTabella & ".idFornitore = " & Id_Cliente
            sql &= ControlChars.CrLf & " and "

            sql &= ControlChars.CrLf & "  (" & NomeTabella & ".idtransazione =0"

            sql &= ControlChars.CrLf & "  or " & NomeTabella & ".idtransazione =" & Id_Transizione & ")"


            sql &= ControlChars.CrLf & " ORDER BY "
            sql &= NomeTabella & ".IdData,  "
            sql &= NomeTabella & ".DataPagamento ,"
            sql &= NomeTabella & ".DataPagato,"
            sql &= NomeTabella & ".RataNr  "
			
			Apri_Cs()
			Scadenze = New DataTable
			
			Command02 = cs.CreateCommand()
			Command02.CommandText = sql
			StringaExportDataGrid2 = Command02.CommandText
			
			Scadenze.Clear()
			Scadenze.Load(Command02.ExecuteReader())
			Command02.Dispose()
			
			With DataGrid2
				.InitializeLifetimeService()
				.ReadOnly = False
				.DataSource = bs


                If Not (.DataSource Is Nothing) Then
                    For Each ax As DataGridViewColumn In .Columns
                        ax.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(ax.HeaderCell)

                        ax.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                    Next
                End If
				
				.RowTemplate.Height = 19
			End With
			
			Cs_close(cs, Command02)
			
			
			DataGrid2.ReadOnly = True
			
			
		End If
		
		
		' Columns are configured by position. Indexes 0–15 follow the SELECT list order (ID …
		' note), so adding or reordering selected columns shifts every header, width and format
		' below.
		With DataGrid2
			For i = 1 To .Columns.Count - 1
				.Columns(i).ReadOnly = True
			Next 
			
			.Columns(0).HeaderText = "Id*"
			
			.Columns(1).HeaderText = "Iddebito"
			.Columns(2).HeaderText = "idCreditore"
			.Columns(3).HeaderText = "Creditore"
            .Columns(4).HeaderText = "  Nr." & ControlChars.CrLf & " Rate"
            .Columns(5).HeaderText = " Rata" & ControlChars.CrLf & "  Nr."
            .Columns(6).HeaderText = " Data" & ControlChars.CrLf & "Emiss."
            .Columns(7).HeaderText = " Data " & ControlChars.CrLf & " Scad."
            .Columns(8).HeaderText = " Data " & ControlChars.CrLf & " P.to"
            .Columns(9).HeaderText = " Importo" & ControlChars.CrLf & "  Rate"
            .Columns(10).HeaderText = " Importo" & ControlChars.CrLf & " Pagato "
            .Columns(11).HeaderText = " Importo " & ControlChars.CrLf & " Saldo"
			.Columns(12).HeaderText = " idpagamento"
			.Columns(13).HeaderText = " idtransazione"
			.Columns(14).HeaderText = " Descrizione debito"
			.Columns(15).HeaderText = " Descrizione rata"
			
			' The id, debt id, supplier id, supplier name and instalment count are hidden. The id
			' columns are still read by name in Visualizza.
			.Columns(0).Visible = False
			
			.Columns(1).Visible = False
			.Columns(2).Visible = False
			.Columns(3).Visible = False
			.Columns(4).Visible = False
			
			.Columns(5).Width = 60
			.Columns(6).Width = 95
			.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			.Columns(7).Width = 95
			.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			.Columns(8).Width = 95
			.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			.Columns(9).Width = 100
			.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			.Columns(10).Width = 100
			.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			.Columns(11).Width = 100
			.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			.Columns(12).Visible = False
			.Columns(13).Visible = False
			.Columns(14).Width = 270
			.Columns(15).Width = 270
			
		End With
		
		
		' The grid shows amounts to four decimals, while the text boxes use two.
		DataGrid2.Columns(9).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid2.Columns(10).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid2.Columns(11).DefaultCellStyle.Format = "#,##0.0000"
		
		
		On Error Resume Next
		' Scrolls back to where the user was before the reload and clears the row selections.
		If Not IsNothing.IsNt(PosDgv2) Then
			
			DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
			DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid2.Rows(0).Selected = False
			DataGrid2.Rows(PosDgv2).Selected = False
			
		End If
		
		
		
	End Sub
	
	''' <summary>
	''' Copies the grid's current row into the input boxes and proposes how much of it this
	''' transaction can pay.
	''' </summary>
	Private Sub Visualizza()
		If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value) Then
			
		Else
			
			On Error Resume Next
			
            ' The selected id makes the next Salvataggio edit this row instead of inserting one.
            C_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
			
			Calcola_totali()
			If IsNothing.IsNt(ResiduoPagato.Text) Then ResiduoPagato.Text = "0,00"
            ' The proposed amount is the smaller of the row's Saldo and what is left of the
            ' transaction. For example, Saldo 500.00 with residual 300.00 proposes 300.00, and
            ' Saldo 200.00 proposes 200.00.
            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value) Then
                If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value > CDbl(ResiduoPagato.Text) + 0 Then
                    ImportoRataPagato.Text = FormatNumber(ResiduoPagato.Text, 2)
                Else
                    ImportoRataPagato.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value, 2)
                End If
            End If
			
            ' A row without a debt gives C_Debito 0, so the save does not recount its instalments.
            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idDebito").Value) Then
                C_Debito = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idDebito").Value
            Else
                C_Debito = 0
            End If
			
            If IsNothing.IsNt(C_Pagamento) Then
                C_Pagamento = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IDPagamento").Value
            End If
			
            ' The payment date box takes the row's issue date (IdData).
            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iddata").Value) Then
                DataPagato.Text = FormatDateTime(CDate(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("iddata").Value), DateFormat.ShortDate)
            End If

            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataPagamento").Value) Then
                DataScadenza.Text = FormatDateTime(CDate(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("scadenza").Value), DateFormat.ShortDate)
            End If

            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("RataNr").Value) Then
                RataNr.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("RataNr").Value
            End If

            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("NrRate").Value) Then
                NrRate.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("NrRate").Value
            End If

            ' ImportoRata shows the row's open Saldo, which is the full amount still due on the
            ' instalment.
            If Not IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value) Then
                ImportoRata.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value, 2)
            End If

		End If
	End Sub
	
	''' <summary>
	''' Hands control back to FrmScadenziarioManuale once this form closes.
	''' </summary>
	Private Sub FrmScadenziarioManualeFornitore_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		Close_rrcd()
		
		FrmScadenziarioManuale.Visible = True
	End Sub
	
	''' <summary>
	''' Prepares the amount box when it gets focus: it defaults empty values and selects the text so
	''' typing replaces it.
	''' </summary>
	Private Sub ImportoRataPagato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoRataPagato.Enter
		On Error Resume Next
		
		' An empty residual closes the form at once.
		If IsNothing.IsNt(ResiduoPagato.Text) Then
			Close()
			Exit Sub
		End If
		
		Totale_Registrato = CDbl(TotaleRegistrato.Text) + 0
		
		' An empty amount is pre-filled with the full residual, which lets a single Enter allocate
		' everything left.
		If IsNothing.IsNt(ImportoRataPagato.Text) Then
			ImportoRataPagato.Text = FormatNumber(ResiduoPagato.Text, 2)
		End If
		
		If IsNothing.IsNt(RataNr.Text) Then
			RataNr.Text = "1"
		End If
		
		If IsNothing.IsNt(NrRate.Text) Then
			NrRate.Text = "1"
		End If
		
		With ImportoRataPagato
			.Select(0, Len(.Text))
		End With
		
	End Sub

    ''' <summary>
    ''' Enter (13) and Tab (9) commit the typed amount. Other keys pass through unchanged.
    ''' </summary>
    Private Sub ImportoRataPagato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoRataPagato.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNothing.IsNt(ImportoRataPagato.Text) Then

                'riscrittura corretta del numero in euro
                ImportoConVirgola = ImportoRataPagato.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoRataPagato.Text = FormatNumber(ImportoConVirgola, 2)

                ' Order matters: save first, then reload the grid, then recompute totals so the
                ' residual reflects the new row.
                Salvataggio()
                On Error Resume Next
                Ridimensiona()

                Calcola_totali()

                ImportoRataPagato.Focus()

            Else
                ImportoRataPagato.Text = FormatNumber(0, 2)
                ImportoRataPagato.Focus()
            End If
            ' Compares the two formatted texts, so the form closes only when they match exactly.
            ' For example, a total of 1,200.00 with 1,200.00 registered closes it.
            If TotalePagamento.Text = TotaleRegistrato.Text Then Me.Close()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

   
    ''' <summary>
    ''' F12 resets every grid row to the default 19-pixel height.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        With DataGrid2
            If DataGrid2 Is Nothing Then Exit Sub
            
            If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next

            End If

        End With
    End Sub

    ''' <summary>
    ''' Sets the captions for the client language. EN, ES, PO and FR have their own texts, and any
    ''' other code gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormFrmScadenziarioManualeFornitore()

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Reset rate"
                Command2.Text = "Automatic"
                Frame3.Text = "Payment"
                Label1.Text = "Description"
                Label10.Text = "Amount paid"
                Label11.Text = "Amount Entered"
                Label12.Text = "Payment Date"
                Label2.Text = "Date of Issue"
                Label21.Text = "Timetable Deb/Credits"
                Label3.Text = "Amount for rate"
                Label4.Text = "Residual payment"
                Label5.Text = "Due Date"
                Label6.Text = "Inst. nr."
                Label7.Text = "Previous Amount"
                Label8.Text = "Rata amount"
                Label9.Text = "Of"
            Case "ES"
                Command1.Text = "Reajusta tasas"
                Command2.Text = "Automática"
                Frame3.Text = "Pago"
                Label1.Text = "Descripción"
                Label10.Text = "Monto pagado"
                Label11.Text = "Importe Grabado"
                Label12.Text = "Fecha de pago"
                Label2.Text = "Fecha de Emisión"
                Label21.Text = "Programación"
                Label3.Text = "Importe de la tasa"
                Label4.Text = "Pago residual"
                Label5.Text = "Fecha De Vencimiento"
                Label6.Text = "Entrega nr."
                Label7.Text = "Monto Anterior"
                Label8.Text = "Importe Rata"
                Label9.Text = "De"
            Case "PO"
                Command1.Text = "Taxa de reajuste"
                Command2.Text = "Automático"
                Frame3.Text = "Pago"
                Label1.Text = "Descrição"
                Label10.Text = "Quantia paga"
                Label11.Text = "Valor registrado"
                Label12.Text = "Data De Pagamento"
                Label2.Text = "Data de emissão"
                Label21.Text = "Períodos de pagamento"
                Label3.Text = "Valor Vencimento"
                Label4.Text = "Pagamento Residual"
                Label5.Text = "Data De Validade"
                Label6.Text = "Parcela nr."
                Label7.Text = "Montante Rata anterior"
                Label8.Text = "Montante Rata"
                Label9.Text = "A"
            Case "FR"
                Command1.Text = "Initialiser taux"
                Command2.Text = "Automatique"
                Frame3.Text = "Paie"
                Label1.Text = "Description"
                Label10.Text = "Montant payé"
                Label11.Text = "Montant Entrez"
                Label12.Text = "Date de Paiement"
                Label2.Text = "Date de publication"
                Label21.Text = "Calendrier"
                Label3.Text = "Montant Echéance"
                Label4.Text = "Paiement résiduel"
                Label5.Text = "Date D'Expiration"
                Label6.Text = "Tranche Nr."
                Label7.Text = "Montant Rata précédente"
                Label8.Text = "Montant rata"
                Label9.Text = "Au"
            Case Else
                Command1.Text = "Azzera rate"
                Command2.Text = "Automatico"
                Frame3.Text = "Pagamento"
                Label1.Text = "Descrizione"
                Label10.Text = "Importo pagato"
                Label11.Text = "Importo Registrato"
                Label12.Text = "Data pagamento"
                Label2.Text = "Data emissione"
                Label21.Text = "Scadenziario"
                Label3.Text = "Importo Scadenza"
                Label4.Text = "Residuo pagamento"
                Label5.Text = "Data Scadenza"
                Label6.Text = "Rata nr."
                Label7.Text = "Rata Importo precedente"
                Label8.Text = "Importo Rata"
                Label9.Text = "Di"
        End Select
    End Sub
End Class
