' Exports a project's journal to the open Excel sheet as one pair of Debit/Credit columns per
' account and currency. It writes a three-line title, then queries the ledger for the distinct
' account/currency pairs and keeps them in parallel arrays. It uses these arrays to build the
' column headers and stores them in the Journal<NomePc>CP and Journal<NomePc>Curr tables. Next it
' calls CreaExpJournal and ExpJournal2, exports the filled Journal<NomePc> table from A7 and sets
' the print area, freeze panes and borders. The variables sql, i and Stringa are declared outside
' this method and shared with the code around it.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Module FunzioniXlsBudget
	Public Sub Exp_StdJournal(ByVal C_Progetto As Double, ByVal DcValute As String, ByVal DataAvvio As Date, ByVal DataClose As Date, ByVal DataInizio As Date, ByVal DataFine As Date)
		Dim Commessa As String = ""
		Dim IdConto() As Double, IdValuta() As Double
		Dim c As Integer = 1
		Dim r As Integer = 1
		Dim StringaU As String
		Dim MaxI As Integer
		GestisciExcel.MyXl.Application.Cells(r, c).Value = CaricaValoriControlli.CaricaValore("progetti", "Titolobreve", "id", C_Progetto)
		c = 1
		r = 2
		GestisciExcel.MyXl.Application.Cells(r, c).Value = "Budget from  " & DataAvvio & " to " & DataClose & " Report from  " & DataInizio & " to " & DataFine
		c = 1
		r = 3
		GestisciExcel.MyXl.Application.Cells(r, c).Value = "Currency " & DcValute
		' The handler only covers the statements from here on, so a failure in the three title
		' writes above is not caught by ErrH.
		On Error GoTo ErrH
		' Grouping returns one row per account and currency, for postings reported to this project
		' but booked to another project. The two unions are added only when S_Unione is set.
		' DataRep picks which date column the range is tested on.
		sql = "select "
		sql = sql & vbCrLf & "  C.idMastro,"
		sql = sql & vbCrLf & "  C.idconto, IdValuta ,idgruppi, Contoreport"
		sql = sql & vbCrLf & "  from "
		sql = sql & NomeContabilità & " P "
		sql = sql & vbCrLf & "   inner join conti C on p.idconto=c.idconto"
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  (p.idprogettorendiconto=" & C_Progetto
		If S_Unione Then
			sql = sql & vbCrLf & Stringa_Unione
		End If
		sql = sql & vbCrLf & " )  "

		sql = sql & vbCrLf & "  and not"
		sql = sql & vbCrLf & "  (p.idprogetto=" & C_Progetto
		' The second union string names its table by the ledger name or by Partitadoppia, so both
		' are renamed to the alias P to match this query.
		StringaU = Replace(Stringa_UnioneP, NomeContabilità, "P")
		StringaU = Replace(StringaU, "Partitadoppia", "P")
		If S_Unione Then
			sql = sql & vbCrLf & StringaU
		End If
		sql = sql & vbCrLf & " )  "
		sql = sql & vbCrLf & "  and "
		If DataRep Then
			sql = sql & vbCrLf & " P.DataReport "
		Else
			sql = sql & vbCrLf & " P.datatransazione "
		End If
		sql = sql & vbCrLf & "  between "
		sql = sql & ModuliUniversali.StringaData(DataInizio)
		sql = sql & vbCrLf & "  and"
		sql = sql & ModuliUniversali.StringaData(DataFine)

		sql = sql & vbCrLf & "  group by"
		sql = sql & vbCrLf & "  C.idMastro,"
		sql = sql & vbCrLf & "  C.idconto,"
		sql = sql & vbCrLf & "  idValuta,"
		sql = sql & vbCrLf & "  idgruppi, Contoreport"
		sql = sql & vbCrLf & "  order by  Contoreport,idValuta"
		i = 0
		' Index 0 is a placeholder, so the accounts sit at indexes 1 to MaxI, which lines up with
		' the 1-based field and column loops below.
		ReDim IdConto(0 To 0)
		ReDim IdValuta(0 To 0)
		IdConto(0) = 0
		IdValuta(0) = 0
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While Not .EOF
				i = i + 1
				ReDim Preserve IdConto(0 To i)
				ReDim Preserve IdValuta(0 To i)
				IdConto(i) = .Fields("idconto").Value
				IdValuta(i) = .Fields("IdValuta").Value
				.MoveNext()
			Loop
			.Close()
		End With
		MaxI = i
		GestisciExcel.MyXl.Application.Visible = True
		On Error GoTo ErrH
		r = 1
		c = 1
		i = 0
		' This check runs after the title rows are written and Excel is made visible, so those
		' rows stay on the sheet when the method stops here.
		If MaxI > 300 Then
			MsgBox("To many c/account, it is impossible to fill the excel file!!!!")
			Exit Sub
		End If
		Dim Rng As Object
		For i = 1 To MaxI
			' Account i starts at column 10 + 2*(i-1), so i=1 gives columns 10-11 and i=3 gives
			' columns 14-15. The first nine columns are left for the fixed fields of the final
			' query.
			c = 9 ' colonna di partenza
			c = c + (i - 1) * 2
			c = c + 1

			GestisciExcel.MyXl.Application.Cells(1, c).Value = CaricaValoriControlli.CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", IdConto(i))
			Stringa = Lettera(c) & ":" & Lettera(c)

			' The account's first column is shaded with colour index 15. Its Credit column is not
			' shaded.
			GestisciExcel.MyXl.Application.Columns(Stringa).Select()
			Rng = GestisciExcel.MyXl.Application.Selection.Interior
			Rng.ColorIndex = 15
			Rng.Pattern = Excel.Constants.xlBoth
			Rng = Nothing
			GestisciExcel.MyXl.Application.Range(Lettera(c) & "1:" & Lettera(c + 1) & "1").Select()
			With GestisciExcel.MyXl.Application.Selection
				.HorizontalAlignment = Excel.Constants.xlCenter
				.VerticalAlignment = Excel.Constants.xlCenter
				.WrapText = True
				.Orientation = 0
				.AddIndent = False
				.IndentLevel = 0
				.ShrinkToFit = False
				.ReadingOrder = Excel.Constants.xlContext
				.MergeCells = False
			End With
			GestisciExcel.MyXl.Application.Selection.Merge()
			GestisciExcel.MyXl.Application.Cells(2, c).Value = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", IdValuta(i))
			GestisciExcel.MyXl.Application.Range(Lettera(c) & "2:" & Lettera(c + 1) & "2").Select()
			With GestisciExcel.MyXl.Application.Selection
				.HorizontalAlignment = Excel.Constants.xlCenter
				.VerticalAlignment = Excel.Constants.xlCenter
				.WrapText = True
				.Orientation = 0
				.AddIndent = False
				.IndentLevel = 0
				.ShrinkToFit = False
				.ReadingOrder = Excel.Constants.xlContext
				.MergeCells = False
			End With
			GestisciExcel.MyXl.Application.Selection.Merge()

			GestisciExcel.MyXl.Application.Cells(3, c).Value = "Debit"
			GestisciExcel.MyXl.Application.Cells(3, c + 1).Value = "Credit"
		Next
		CreaExpJournal(MaxI)

		sql = "Select * from"
		sql = sql & vbCrLf & "  Journal" & NomePc & "CP "
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' This adds one row whose field i holds account i by position, and field 0 is left
			' unset. It relies on the table made by CreaExpJournal keeping its columns in header
			' order.
			.AddNew()
			For i = 1 To MaxI
				.Fields(i).Value = IdConto(i)
			Next
			.Update()
			.Close()
		End With
		sql = "Select * from"
		sql = sql & vbCrLf & "  Journal" & NomePc & "Curr "
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			.AddNew()
			For i = 1 To MaxI
				.Fields(i).Value = IdValuta(i)
			Next
			.Update()
			.Close()
		End With
		' ExpJournal2 is called only after both lookup rows are stored, and it gets the same MaxI
		' that sized them.
		ExpJournal2(DataInizio, DataFine, C_Progetto, MaxI)

		' Nine fixed columns (A to I) come first, then Col1Debit, Col1Credit and so on. This keeps
		' each pair under the header written at column 10 + 2*(i-1).
		sql = "select "
		sql = sql & vbCrLf & " dataTransazione "
		sql = sql & vbCrLf & ",  DataReport "
		sql = sql & vbCrLf & ",  datafattura"
		sql = sql & vbCrLf & ",  Cast(NumeroTransazione AS Char(8)) +' ' + c.Città As NumeroTransazione"
		sql = sql & vbCrLf & ",  description"
		sql = sql & vbCrLf & ",  contoreport"
		sql = sql & vbCrLf & ",  DareRendiconto"
		sql = sql & vbCrLf & ",  importodepositi-  importoPrelievi As Curr"
		sql = sql & vbCrLf & ",  TassoCambio"
		For i = 1 To MaxI
			sql = sql & vbCrLf & ",  Col" & i & "Debit"
			sql = sql & vbCrLf & ",  Col" & i & "Credit"
		Next i
		sql = sql & vbCrLf & "  from "
		sql = sql & vbCrLf & " Journal" & NomePc & " P"
		sql = sql & vbCrLf & "   inner join elencosedi C on p.idsede=c.IdSede"
		sql = sql & vbCrLf & "  order BY "
		If DataRep Then
			sql = sql & vbCrLf & " P.DataReport "
		Else
			sql = sql & vbCrLf & " P.datatransazione "
		End If
		sql = sql & vbCrLf & ",  numerotransazione"

		GestisciExcel.ExportRsetInXls("A7", sql)
		' The last used row is the first used row plus the row count minus one, so it is the
		' bottom of the exported data.
		r = GestisciExcel.xlSheet.UsedRange.Row + GestisciExcel.xlSheet.UsedRange.Rows.Count - 1
		' The last column is 2*MaxI + 9, which is the Credit column of the last account. With
		' MaxI=2 it is column 13.
		Stringa = "A1:" & Lettera(MaxI * 2 + 9) & r
		GestisciExcel.MyXl.ActiveSheet.PageSetup.PrintArea = Stringa
		' Freezing at A4 keeps the three header rows in view while scrolling.
		GestisciExcel.xlSheet.Range("A4").Select()
		GestisciExcel.MyXl.Application.ActiveWindow.FreezePanes = True
		' Thin borders are drawn on the outer edges and on every inner line of the whole print
		' range. Diagonal lines are cleared first.
		GestisciExcel.xlSheet.Range("A1:" & Lettera(MaxI * 2 + 9) & r).Select()

		GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
		GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
		With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.TintAndShade = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With
		With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.TintAndShade = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With
		With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.TintAndShade = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With
		With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.TintAndShade = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With
		With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.TintAndShade = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With
		With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.TintAndShade = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With
		Exit Sub
' Resume Next shows the error, saves the failing SQL text and then continues with the next
' statement. So one failed query or cell write does not stop the rest of the export.
ErrH:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next


	End Sub
End Module
