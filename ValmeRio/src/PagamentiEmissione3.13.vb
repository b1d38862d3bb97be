' Loads the manual payment rows (Manuale = 1), optionally narrowed to one bank, into DataGrid1,
' then styles both grids by column position. Ridimensiona builds and runs the query and loads the
' rows into Elenco. It binds Elenco to DataGrid1 through a BindingSource, adds filter headers and
' a font, and calls FormattaDataGrid1 for colours and editability. It then sets widths, visibility
' and number formats and restores the saved scroll position and selection. Every index used here
' follows the column order of the SELECT, so adding, removing or reordering a selected column
' shifts the meaning of all later indexes.
Imports System.Windows
Imports System.Data.SqlClient

Partial Friend Class PagamentiEmissione3
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Paints every column of DataGrid2 light yellow, then makes columns 0 to 4 and 12 white. It
	''' leaves only 0, 5 and 12 editable, so column 5 is editable yet yellow and columns 1 to 4 are
	''' white yet read-only. DataGrid2 needs at least 13 columns or indexing fails.
	''' </summary>
	Private Sub FormattaDataGrid2()
		With DataGrid2
			For i = 0 To .ColumnCount - 1
				.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
			Next
			
			For i = 0 To 0
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
			
			For i = 1 To 4
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
			
			For i = 12 To 12
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
			
		End With
		
		' Clearing the grid-level flag first lets the per-column ReadOnly settings below decide
		' which cells can be edited.
		DataGrid2.ReadOnly = False
		
		With DataGrid2
			For i = 0 To 0
				.Columns(i).ReadOnly = False
			Next
			
			For i = 1 To 4
				.Columns(i).ReadOnly = True
			Next
			
			For i = 5 To 5
				.Columns(i).ReadOnly = False
			Next
			
			For i = 6 To 11
				.Columns(i).ReadOnly = True
			Next
			
			
			For i = 12 To 12
				.Columns(i).ReadOnly = False
			Next
			' Starts at 13, so every column past the editable column 12 is locked, however many
			' the grid has.
			For i = 13 To .ColumnCount - 1
				.Columns(i).ReadOnly = True
			Next
			
			
			
		End With
	End Sub
	
	Private Sub Ridimensiona()
		' Any error from here on stops the loading and shows its message. A failed query or a
		' missing column leaves the grid partly loaded or partly formatted.
		On Error GoTo GestioneErrore
		' The text is rebuilt from scratch on each call. The column order fixes the indexes used
		' by FormattaDataGrid1 and the width code below: 0 is Sepa, 14 to 19 are the amounts and
		' rate, and the last of the 59 columns, index 58, is Utente.
		sql =		" SELECT"
		sql = sql & vbCrLf & " FEPT.Sepa  "
		sql = sql & vbCrLf & "  ,FEPT.Emetti  "
		sql = sql & vbCrLf & " , FEPT.CodiceSia  "
		sql = sql & vbCrLf & " , FEPT.MioIBAN  "
		sql = sql & vbCrLf & " , FEPT.MioAbi  "
		sql = sql & vbCrLf & " , FEPT.MioCab  "
		sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
		sql = sql & vbCrLf & " , C.Nomesocietà  AS CreditorePD"
		sql = sql & vbCrLf & " , FEPT.Intestatario  "
		sql = sql & vbCrLf & " , P.Titolobreve as progetto"
		sql = sql & vbCrLf & " , FEPT.NumeroFattura  "
		sql = sql & vbCrLf & " , FEPT.DataFattura  "
		sql = sql & vbCrLf & " , FEPT.Description  "
		sql = sql & vbCrLf & " , V.Descrizione"
		sql = sql & vbCrLf & " , FEPT.ImportoPagamento  "
		sql = sql & vbCrLf & " , FEPT.ImportoRitenuta  "
		sql = sql & vbCrLf & " , FEPT.TassoC  "
		sql = sql & vbCrLf & " , FEPT.ImportoPagamentoVal  "
		sql = sql & vbCrLf & " , FEPT.ImportoRitenutaVal  "
		sql = sql & vbCrLf & " , FEPT.ImportoPagatoVal  "
		sql = sql & vbCrLf & " , FEPT.NomeSocietà  AS Creditore"
		sql = sql & vbCrLf & " , FEPT.Indirizzo  "
		sql = sql & vbCrLf & " , FEPT.Città  "
		sql = sql & vbCrLf & " , FEPT.StatoOProvincia  "
		sql = sql & vbCrLf & " , FEPT.CAP  "
		sql = sql & vbCrLf & " , FEPT.Iban  "
		sql = sql & vbCrLf & " , FEPT.ABI  "
		sql = sql & vbCrLf & " , FEPT.Cab  "
		sql = sql & vbCrLf & " , FEPT.CCorrente  "
		sql = sql & vbCrLf & " , FEPT.Cin  "
		sql = sql & vbCrLf & " , FEPT.SWIFT  "
		sql = sql & vbCrLf & " , FEPT.Banca  "
		sql = sql & vbCrLf & " , FEPT.Sportello  "
		sql = sql & vbCrLf & " , FEPT.Codicefiscale  "
		sql = sql & vbCrLf & " , FEPT.PartitaIva  "
		sql = sql & vbCrLf & " , FEPT.NumeroTransazione  "
		sql = sql & vbCrLf & " , FEPT.IdSede  "
		sql = sql & vbCrLf & " , FEPT.IDBanca  "
		sql = sql & vbCrLf & " , FEPT.IdSedeCompetenza  "
		sql = sql & vbCrLf & " , FEPT.IdContoRF  "
		sql = sql & vbCrLf & " , FEPT.IdContoD  "
		sql = sql & vbCrLf & " , FEPT.IdContoF  "
		sql = sql & vbCrLf & " , FEPT.IdScadenziario  "
		sql = sql & vbCrLf & " , FEPT.Iddebito  "
		sql = sql & vbCrLf & " , FEPT.idTransazione  "
		sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
		sql = sql & vbCrLf & " , FEPT.NumeroPagamento  "
		sql = sql & vbCrLf & " , FEPT.idprogettoRendiconto  "
		sql = sql & vbCrLf & " , FEPT.IdValuta"
		sql = sql & vbCrLf & " , FEPT.IdValutaOr"
		sql = sql & vbCrLf & " , FEPT.IdFornitore"
		sql = sql & vbCrLf & " , FEPT.IdStato  "
		sql = sql & vbCrLf & " , FEPT.Estero  "
		sql = sql & vbCrLf & " , FEPT.Pagato  "
		sql = sql & vbCrLf & " , FEPT.Presentata  "
		sql = sql & vbCrLf & " , FEPT.Manuale  "
		sql = sql & vbCrLf & " , FEPT.IdNum  "
		sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
		sql = sql & vbCrLf & " , FEPT.Utente  "
		sql = sql & vbCrLf & " FROM"
		sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer FEPT"
		sql = sql & vbCrLf & " Left JOIN Contatti C ON C.IdContatto = FEPT.IdFornitore"
		sql = sql & vbCrLf & " Left Join Progetti P On P.Id=FEPT.idprogettorendiconto"
		sql = sql & vbCrLf & " Left Join Valute V on V.ID = FEPT.IdValuta"
		
		
		sql = sql & vbCrLf & " WHERE FEPT.Manuale  = 1 "
		
		' When IsNt(C_BancaFiltra) is False, the bank id is written straight into the SQL text as
		' an extra AND on top of Manuale = 1.
		If IsNt(C_BancaFiltra) = False Then
			sql = sql & vbCrLf & "AND FEPT.IDBanca = " & C_BancaFiltra
		End If
		
		sql = sql & vbCrLf & " ORDER BY "
		sql = sql & vbCrLf & " C.Nomesocietà  "
		sql = sql & vbCrLf & " , FEPT.Intestatario  "
		sql = sql & vbCrLf & " , P.Titolobreve"
		sql = sql & vbCrLf & " , FEPT.DataFattura  "
		sql = sql & vbCrLf & " , FEPT.NumeroFattura  "
		
		
		Apri_Cs()
		Elenco = New DataTable
		
		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		
		
		StringaExportDataGrid1 = Command01.CommandText 'export pdf
		
		Elenco.Clear()
		' Load reads the whole result before the connection is closed further down, so the bound
		' grid keeps its rows afterwards.
		Elenco.Load(Command01.ExecuteReader)
		
		
		
		Command01.Dispose()
		
		DataGrid1.InitializeLifetimeService()
		Dim dt As BindingSource
		dt = New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = dt
		
		If DataGrid1.DataSource Is Nothing = False Then
			For Each col As DataGridViewColumn In DataGrid1.Columns
				' The loop runs over the columns the binding has just produced. Each header is
				' wrapped in an auto-filter header cell built from the existing one.
				col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
				col.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		
		
		DataGrid1.RowTemplate.ReadOnly = False
		DataGrid1.RowTemplate.Height = 19
		
		Cs_close(cs,Command01)
		DataGrid1.ReadOnly = False
		' Colours and editability are set before the widths and visibility that follow, and they
		' rely on the same column positions.
		FormattaDataGrid1()
		
		DataGrid1.Columns(0).Width = 50
		DataGrid1.Columns(1).Width = 50
		DataGrid1.Columns(2).Visible = False
		DataGrid1.Columns(3).Visible = False
		DataGrid1.Columns(4).Visible = False
		DataGrid1.Columns(5).Visible = False
		DataGrid1.Columns(6).Visible = False
		DataGrid1.Columns(7).Width = 180
		DataGrid1.Columns(8).Width = 180
		DataGrid1.Columns(9).Width = 150
		DataGrid1.Columns(10).Width = 70
		DataGrid1.Columns(11).Width = 70
		DataGrid1.Columns(12).Width = 180
		DataGrid1.Columns(13).Width = 50
		DataGrid1.Columns(14).Width = 90
		DataGrid1.Columns(15).Width = 90
		DataGrid1.Columns(16).Width = 90
		DataGrid1.Columns(17).Width = 90
		DataGrid1.Columns(18).Width = 90
		DataGrid1.Columns(19).Width = 90
		DataGrid1.Columns(20).Width = 150
		DataGrid1.Columns(21).Width = 120
		DataGrid1.Columns(22).Width = 100
		DataGrid1.Columns(23).Width = 40
		DataGrid1.Columns(24).Width = 60
		DataGrid1.Columns(25).Width = 180
		DataGrid1.Columns(26).Width = 40
		DataGrid1.Columns(27).Visible = False
		DataGrid1.Columns(28).Width = 80
		
		
		DataGrid1.Columns(29).Visible = False
		DataGrid1.Columns(30).Width = 120
		DataGrid1.Columns(31).Width = 150
		DataGrid1.Columns(32).Width = 150
		DataGrid1.Columns(33).Width = 120
		DataGrid1.Columns(34).Width = 90
		' This overrides the widths set just above by hiding 21 to 34. With the next loop, which
		' stops at ColumnCount - 2 (57 for 59 columns), the visible columns end up being 0, 1, 7
		' to 20 and the last one, 58.
		For i = 21 To 34
			DataGrid1.Columns(i).Visible = False
		Next
		For i = 35 To DataGrid1.ColumnCount - 2
			DataGrid1.Columns(i).Visible = False
		Next
		For i = 14 To 15
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).Width = 90
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
		Next
		For i = 16 To 16
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).Width = 60
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
		Next
		
		' Columns 14, 15 and 17 to 19 show two decimals, while column 16 (TassoC) above shows
		' four. For example, 1234.5 is shown as 1,234.50 and a rate of 1.1 as 1.1000.
		For i = 17 To 19
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(i).Width = 90
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
		Next
		
		'10/02/2020
		On Error Resume Next
		' From the preceding On Error Resume Next onward, errors are skipped. An empty grid with
		' no row 0, or a saved position beyond the new row count, does not show a message and does
		' not stop the load.
		DataGrid1.Rows(0).Selected = False
		
		If IsNt(PosDgv1) = False Then
			' The view is scrolled to PosStart1, and the first displayed row and row 0 are
			' deselected. Row PosDgv1 is then selected, giving back the position held before the
			' reload.
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
		Exit Sub
		
' Reached only from errors raised before On Error Resume Next. The message is shown and the grid
' keeps whatever state it had reached.
GestioneErrore:
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
		
	End Sub
	
	''' <summary>
	''' Columns of DataGrid1 are white exactly where they are editable: 1, 8, 10 to 12 and 14 to 34.
	''' All others are light yellow and read-only. Indexes up to 34 are used directly, so at least
	''' 35 columns are needed.
	''' </summary>
	Private Sub FormattaDataGrid1()
		With DataGrid1
			For i = 0 To .ColumnCount - 1
				.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
			Next
			
			For i = 1 To 1
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
			
			For i = 8 To 8
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
			
			For i = 10 To 12
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
			
			For i = 14 To 34
				.Columns(i).DefaultCellStyle.BackColor = Color.White
			Next
		End With
		
		DataGrid1.ReadOnly = False
		
		With DataGrid1
			For i = 0 To 0
				.Columns(i).ReadOnly = True
			Next
			
			For i = 1 To 1
				.Columns(i).ReadOnly = False
			Next
			
			For i = 2 To 7
				.Columns(i).ReadOnly = True
			Next
			
			For i = 8 To 8
				.Columns(i).ReadOnly = False
			Next
			
			For i = 9 To 9
				.Columns(i).ReadOnly = True
			Next
			
			For i = 10 To 12
				.Columns(i).ReadOnly = False
			Next
			
			For i = 13 To 13
				.Columns(i).ReadOnly = True
			Next
			
			For i = 14 To 34
				.Columns(i).ReadOnly = False
			Next
			
			' Locks the last column whatever the count. With the 59 columns of the query this is
			' 58 (Utente), which lies outside the 14 to 34 range above.
			For i = .ColumnCount - 1 To .ColumnCount - 1
				.Columns(i).ReadOnly = True
			Next
		End With
		
	End Sub
	
End Class
