' Resets the ledger filter controls and exports totals of transfers between projects to an Excel
' sheet. CommandCBL7_Click puts the filter checkboxes, the site, currency and project selections
' and two text boxes back to their starting state. CommandCBL8_Click reads C_Progetto, C_SedeComp
' and the DataInizio/DataFine boxes to build a two-part SQL query. It runs the query on the
' connection cn into rrcd1, writes the rows to the Mastri sheet, adds Excel subtotals and saves
' through SalvaXls. The two handlers share the C_ fields, so the export filters on whatever the
' last reset or selection left there.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Friend Class MovimentiFondi
	Inherits System.Windows.Forms.Form
		
#Region "Codice generato da Progettazione Windows Form "
#End Region 
	
	''' <summary>
	''' Resets the filters: AzzeraCBLCheck runs first and AzzeraCBL last, and in between every
	''' listed checkbox is cleared except CheckCBL73, the one box set to Checked here.
	''' </summary>
	Private Sub CommandCBL7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL7.Click
		AzzeraCBLCheck()
		CheckCBL76.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL71.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL72.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL75.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL69.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBL74.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked
		' CommandCBL8_Click passes C_SedeComp and C_Progetto to IsNt to decide whether to add the
		' site and project filters, so zeroing them here changes what the next export filters on.
		C_SedeComp = 0
		C_SedeAmm = 0
		C_Valuta = 0
		C_Progetto = 0
		CaricaValoriControlli.CaricaCBValute(DCValute)
		CaricaCBLSedeAmm()
		Europrelievi.Text = ""
		Text1.Text = ""
		AzzeraCBL()
		
	End Sub
	
	Private Sub CommandCBL8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCBL8.Click
		' Any runtime error up to the query jumps to the label, which shows the error and leaves
		' without output. An unparsable date in CDate ends up there too.
		On Error GoTo errore_CommandCBL8_Click
		
		Dim Riga As Integer
		Dim Colonna As Integer
		Dim i As Integer
		Dim NomeOutput As String
		' MyXl and xlSheet are not set in this method, so they must already refer to the open
		' workbook once GetExcel and FocusSheet have run.
		NomeOutput = NomeFolderTemp & "\" & "Mastri" & ".xlsx"
		
		GetExcel(NomeOutput)
		MyXl.Application.Visible = True
		FocusSheet("Mastri")
		
		
		' Selecting every cell first makes the font settings apply to the whole Mastri sheet; the
		' second With block repeats the first and adds Size 8.
		MyXl.Application.Cells.Select()
		
		xlSheet.Range("A1").Activate()
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Size = 8
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With
		
		
		' The first SELECT takes each linked pair from TransfersHQCambiaValutaIE whose two entries
		' are on the same account, F_ContoTransfers(), but on different projects. It sums entry
		' P's deposits as the credit of P's project against P1's project, using P's currency and
		' sites.
		sql = "SELECT     "
		sql = sql & vbCrLf & " TOP (100) PERCENT "
		sql = sql & vbCrLf & " PR.TitoloBreve AS [Pr Credito], "
		sql = sql & vbCrLf & " valute.Descrizione As Curr, "
		sql = sql & vbCrLf & " Sum(P.ImportoDepositi) AS Prestito, "
		sql = sql & vbCrLf & " Sum(P.EuroDepositi) AS EuroCredito, "
		sql = sql & vbCrLf & " PR1.TitoloBreve AS [Pr Debito],"
		sql = sql & vbCrLf & " ES1.Città AS [Sede Credito], "
		sql = sql & vbCrLf & " ES2.Città AS [Sede Debito]"
		sql = sql & vbCrLf & " FROM         partitadoppiaCollegate INNER JOIN"
		sql = sql & vbCrLf & "                      partitadoppia AS P ON partitadoppiaCollegate.NumeroTransazione = P.NumeroTransazione AND partitadoppiaCollegate.IDSede = P.IdSede INNER JOIN"
		sql = sql & vbCrLf & "                      partitadoppia AS P1 ON partitadoppiaCollegate.IDSede = P1.IdSede AND partitadoppiaCollegate.NumeroTransazione2 = P1.NumeroTransazione AND "
		sql = sql & vbCrLf & "                      P.IDConto = P1.IDConto INNER JOIN"
		sql = sql & vbCrLf & "                      conti AS C1 ON P.IDConto = C1.IdConto INNER JOIN"
		sql = sql & vbCrLf & "                      conti AS C ON P1.IDConto = C.IdConto INNER JOIN"
		sql = sql & vbCrLf & "                      progetti AS PR1 ON P1.idprogettorendiconto = PR1.ID INNER JOIN"
		sql = sql & vbCrLf & "                      progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN"
		sql = sql & vbCrLf & "                      elencosedi ON partitadoppiaCollegate.IDSede = elencosedi.IdSede"
		sql = sql & vbCrLf & "                     INNER JOIN  valute ON P.IdValuta = valute.Id"
		sql = sql & vbCrLf & "                     INNER JOIN     elencosedi AS ES2 ON P1.IdSedeCompetenza = ES2.IdSede INNER JOIN"
		sql = sql & vbCrLf & "                      elencosedi AS ES1 ON P.IdSedeCompetenza = ES1.IdSede"
		sql = sql & vbCrLf & " WHERE     "
		sql = sql & vbCrLf & " (partitadoppiaCollegate.Form = N'TransfersHQCambiaValutaIE') "
		sql = sql & vbCrLf & " AND (NOT (P1.idprogettorendiconto = P.idprogettorendiconto)) "
		sql = sql & vbCrLf & " AND (P.IDConto = " & F_ContoTransfers() & ")"
		' The project and site filters here test P; the matching filters in the second SELECT test
		' P1, because that half swaps the roles of the two entries.
		If IsNt(C_Progetto) = False Then
			sql = sql & vbCrLf & "  and ("
			sql = sql & vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
			sql = sql & vbCrLf & ")"
		End If
		If IsNt(C_SedeComp) = False Then
			sql = sql & vbCrLf & " and"
			sql = sql & vbCrLf & " ("
			sql = sql & vbCrLf & " P.IDsedecompetenza = " & C_SedeComp
			sql = sql & vbCrLf & ")"
		End If
		' With both dates the range is inclusive (BETWEEN). With only a start date the comparison
		' is strict (>). With only an end date the comparison is inclusive (<=).
		If IsNt(DataInizio.Text) = False Then
			If IsNt(DataFine.Text) = False Then
				Stringa = "  and (p.datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  " & StringaData(CDate(DataFine.Text))
				Stringa = Stringa & ") "
			Else
				Stringa = " and (p.datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
				Stringa = Stringa & ") "
			End If
			sql = sql & Stringa
		ElseIf IsNt(DataFine.Text) = False Then
			sql = sql & " and (p.datatransazione <= " & StringaData(CDate(DataFine.Text)) & ") "
		End If
		
		sql = sql & vbCrLf & " GROUP BY    "
		sql = sql & vbCrLf & " PR.TitoloBreve, "
		sql = sql & vbCrLf & " valute.Descrizione, "
		sql = sql & vbCrLf & " PR1.TitoloBreve,"
		sql = sql & vbCrLf & " ES1.Città, "
		sql = sql & vbCrLf & " ES2.Città"
		' UNION, not UNION ALL, collapses rows that are identical across both halves, and the
		' result takes its column names from the first SELECT, so the Debito and EuroDebito sums
		' appear under Prestito and EuroCredito.
		sql = sql & vbCrLf & " UNION"
		' The second SELECT mirrors the first with P and P1 exchanged: it sums P1's deposits minus
		' withdrawals, in native currency and in euro, as the credit of P1's project against P's
		' project, with P1's currency and competence site.
		sql = sql & vbCrLf & " SELECT     "
		sql = sql & vbCrLf & " TOP (100) PERCENT"
		sql = sql & vbCrLf & " PR1.TitoloBreve AS [Pr Credito], "
		sql = sql & vbCrLf & " valute.Descrizione, "
		sql = sql & vbCrLf & " sum(P1.ImportoDepositi - P1.ImportoPrelievi) AS Debito, "
		sql = sql & vbCrLf & " sum(P1.EuroDepositi - P1.EuroPrelievi) AS EuroDebito, "
		sql = sql & vbCrLf & " PR.TitoloBreve AS [Pr Debito],"
		sql = sql & vbCrLf & " ES1.Città AS [Sede Credito], "
		sql = sql & vbCrLf & " ES2.Città AS [Sede Debito]"
		sql = sql & vbCrLf & " FROM         partitadoppiaCollegate  INNER JOIN"
		sql = sql & vbCrLf & "                       partitadoppia AS P ON partitadoppiaCollegate.NumeroTransazione = P.NumeroTransazione AND partitadoppiaCollegate.IDSede = P.IdSede INNER JOIN"
		sql = sql & vbCrLf & "                       partitadoppia AS P1 ON partitadoppiaCollegate.IDSede = P1.IdSede AND partitadoppiaCollegate.NumeroTransazione2 = P1.NumeroTransazione AND "
		sql = sql & vbCrLf & "                       P.IDConto = P1.IDConto INNER JOIN"
		sql = sql & vbCrLf & "                       conti AS C1 ON P.IDConto = C1.IdConto INNER JOIN"
		sql = sql & vbCrLf & "                       conti AS C ON P1.IDConto = C.IdConto INNER JOIN"
		sql = sql & vbCrLf & "                       progetti AS PR1 ON P1.idprogettorendiconto = PR1.ID INNER JOIN"
		sql = sql & vbCrLf & "                       progetti AS PR ON P.idprogettorendiconto = PR.ID INNER JOIN"
		sql = sql & vbCrLf & "                       elencosedi AS elencosedi_1 ON partitadoppiaCollegate.IDSede = elencosedi_1.IdSede"
		sql = sql & vbCrLf & "                      INNER JOIN  valute ON P1.IdValuta = valute.Id"
		sql = sql & vbCrLf & "                      INNER JOIN     elencosedi AS ES2 ON P.IdSedeCompetenza = ES2.IdSede INNER JOIN"
		sql = sql & vbCrLf & "                       elencosedi AS ES1 ON P1.IdSedeCompetenza = ES1.IdSede"
		sql = sql & vbCrLf & "  WHERE     "
		sql = sql & vbCrLf & "  (partitadoppiaCollegate.Form = N'TransfersHQCambiaValutaIE') "
		sql = sql & vbCrLf & "  AND (NOT (P1.idprogettorendiconto = P.idprogettorendiconto)) "
		sql = sql & vbCrLf & "  AND (P.IDConto = " & F_ContoTransfers() & ")"
		If IsNt(C_Progetto) = False Then
			sql = sql & vbCrLf & "   and ("
			sql = sql & vbCrLf & "  P1.IDprogettorendiconto = " & C_Progetto
			sql = sql & vbCrLf & " )"
		End If
		If IsNt(C_SedeComp) = False Then
			sql = sql & vbCrLf & "  and"
			sql = sql & vbCrLf & "  ("
			sql = sql & vbCrLf & "  P1.IDsedecompetenza = " & C_SedeComp
			sql = sql & vbCrLf & " )"
		End If
		If IsNt(DataInizio.Text) = False Then
			If IsNt(DataFine.Text) = False Then
				Stringa = " and (p1.datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  " & StringaData(CDate(DataFine.Text))
				Stringa = Stringa & ")"
			Else
				Stringa = " and (p1.datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
				Stringa = Stringa & ")"
			End If
			sql = sql & Stringa
		ElseIf IsNt(DataFine.Text) = False Then
			sql = sql & " and (p1.datatransazione <= " & StringaData(CDate(DataFine.Text)) & ")"
		End If
		
		sql = sql & vbCrLf & " GROUP BY    "
		sql = sql & vbCrLf & " PR1.TitoloBreve, "
		sql = sql & vbCrLf & " valute.Descrizione, "
		sql = sql & vbCrLf & " PR.TitoloBreve,"
		sql = sql & vbCrLf & " ES1.Città, "
		sql = sql & vbCrLf & " ES2.Città"
		
		' ORDER BY applies to the whole union; sorting on Pr Credito first keeps each creditor
		' project's rows together, which the Subtotal call below relies on to give one total per
		' project.
		sql = sql & vbCrLf & " ORDER BY [Pr Credito], [Pr Debito]"
		' From here on errors are ignored and execution carries on with the next line, except a
		' failed query, which goes to the label.
		On Error Resume Next
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
		If Err.Number <> 0 Then GoTo errore_CommandCBL8_Click
		' Colonna starts at zero from its declaration and is incremented before each write, so
		' field i lands in column i+1: the seven fields fill A to G, with names in row 1 and data
		' from row 2.
		Riga = 1
		For i = 0 To rrcd1.Fields.Count - 1
			Colonna = Colonna + 1
			MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(i).Name
		Next 
		' Under Resume Next a failing cell write is skipped and the loop goes on, so a bad value
		' leaves that cell as it was instead of stopping the export.
		While Not rrcd1.EOF
			i = 0
			Colonna = 0
			Riga = Riga + 1
			MyXl.Application.Cells(Riga, 1).Select()
			For i = 0 To rrcd1.Fields.Count - 1
				Colonna = Colonna + 1
				MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(i).Value
			Next 
			
			rrcd1.MoveNext()
		End While 
		' The recordset is closed before the formatting steps, so rrcd1 can be opened again on the
		' next click.
		rrcd1.Close()
		MyXl.Application.Visible = True
		
		
		
		MyXl.Application.Cells.Select()
		MyXl.Application.Columns("A:K").Activate()
		MyXl.Application.Cells.EntireColumn.AutoFit()
		MyXl.Application.Columns("G:K").Select()
		MyXl.Application.Columns("G:K").Activate()
		MyXl.Application.Columns("A:K").Select()
		MyXl.Application.Columns("A:K").Activate()
		' Subtotal groups on column A and sums columns 3 and 4, Prestito and EuroCredito. For
		' example, rows with Pr Credito X, X, Y get a total line after the two X rows, another
		' after Y and a grand total at the bottom, with a page break between groups. Replace drops
		' any earlier subtotals.
		MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=New Object() {3, 4}, Replace_Renamed:=True, PageBreaks:=True, SummaryBelowData:=True)
		
		
		' Excel is hidden again before saving, and the file goes to SalvaXls under the name
		' BLines_Comparison rather than the Mastri path opened above.
		MyXl.Application.Visible = False
		
		NomeOutput = "BLines_Comparison"
		SalvaXls((NomeOutput))
		
		Exit Sub
		
' Reached from an error in the first section or from a failed Open; it only shows the message, so
' the workbook opened by GetExcel is left as it is.
errore_CommandCBL8_Click: 
		MsgBox(Err.Description)
	End Sub
End Class
