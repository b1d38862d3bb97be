' Runs a data-entry window that records purchase lines for a project in
' ControlloProceduraAcquisti, shows that project's saved lines in DataGrid1 and can export the
' grid to Excel. The C_ fields hold the ids chosen in the combo boxes, and the text boxes hold the
' description, the date and the amounts. Enter or Tab moves focus along Descrizione, DutyDate,
' DCSede, DCBItem, DCTipoAcq, DCValute, Prezzo, Quantita, Euro, DcProcAcq and finally Command2.
' Price times quantity gives Importo, and Cambio turns that into Euro by the rate valid on
' DutyDate. F_Procedura then picks a purchase procedure from the Euro amount, the date and the
' project's funder. Saving goes through Salvataggio, and Ridimensiona then reloads the grid and
' restores its scroll position.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports VB2002 = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports DataTable = System.Data.DataTable

Partial Friend Class ControlloProceduraAcquisto
	Inherits System.Windows.Forms.Form
	Dim C_Stato As Double
	Dim Command01 As New SqlCommand
	''' <summary>
	''' Grid row index and first visible row, captured in Command2_Click before a save so
	''' Ridimensiona can reselect the row and scroll back after the grid is rebuilt.
	''' </summary>
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	''' <summary>
	''' Holds the SQL text of the last grid load made by Ridimensiona.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Id of the selected project; Ridimensiona, CaricaDcBItem and CaricaDcProcAcq all filter on
	''' it, and Ridimensiona loads nothing while IsNothing.IsNt reports it empty.
	''' </summary>
	Dim C_Progetto As Double
	Dim C_SedeAmm As Double
	Dim C_Conto As Double
	Dim C_Valuta As Double
	Dim C_Procedura As Double
	''' <summary>
	''' Id (idautonumber) of the grid row being edited; Salvataggio chooses between updating that
	''' row and adding a new one by it, and Azzera sets it to 0.
	''' </summary>
	Dim C_Riga As Double
	Dim C_TipoAcq As Double
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
	''' <summary>
	''' Writes the form's values into ControlloProceduraAcquisti through the shared recordset rrcd1.
	''' When IsNothing.IsNt(C_Riga) is False, the row whose idautonumber equals C_Riga is opened
	''' under a pessimistic lock and edited in place. Otherwise the same query is opened and AddNew
	''' starts a fresh row, the query giving the recordset the table's columns.
	''' </summary>
	Private Sub Salvataggio()
		Dim rsControllo As ADODB.Recordset = rrcd1
		If Not IsNothing.IsNt(C_Riga) Then
			sql = "select * from controlloproceduraacquisti where idautonumber = " & C_Riga
			rsControllo.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		Else
			sql = "select * from controlloproceduraacquisti where idautonumber = " & C_Riga
			rsControllo.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			rsControllo.AddNew()
		End If
		' From here a failing field assignment is skipped and the remaining ones are still
		' written, so a text box holding a value the column cannot take does not stop the Update.
		' idFornitore is always written as 0, and C_TipoAcq is not stored.
		On Error Resume Next
		rsControllo.Fields("idsede").Value = C_SedeAmm
		rsControllo.Fields("DutyDate").Value = DutyDate.Text
		rsControllo.Fields("idprogetto").Value = C_Progetto
		rsControllo.Fields("idconto").Value = C_Conto
		rsControllo.Fields("idFornitore").Value = 0
		rsControllo.Fields("idProcedura").Value = C_Procedura
		rsControllo.Fields("Descrizione").Value = Descrizione.Text
		rsControllo.Fields("IdValuta").Value = C_Valuta
		rsControllo.Fields("Prezzo").Value = Prezzo.Text
		rsControllo.Fields("Quantita").Value = Quantita.Text
		rsControllo.Fields("Amount").Value = Importo.Text
		rsControllo.Fields("Amounteuro").Value = Euro.Text
		rsControllo.Update()
		rsControllo.Close()
		rsControllo = Nothing
	End Sub
	''' <summary>
	''' Clears the entry fields for a new line and reloads the project, branch and currency lists.
	''' C_Progetto and C_Procedura keep their values, so the grid still shows the same project.
	''' </summary>
	Private Sub Azzera()
		C_Riga = 0
		C_SedeAmm = 0
		DutyDate.Text = ""
		C_Conto = 0
		Descrizione.Text = ""
		C_Valuta = 0
		Prezzo.Text = 0
		Quantita.Text = 0
		Importo.Text = 0
		Euro.Text = 0
		CaricaDcProgettiL()
		CaricaDcSedi()
		CaricaDcValute()
	End Sub
	''' <summary>
	''' Saves the current line. The checks run in a fixed order, and the first one that fails puts
	''' focus on the field to fill and stops: description, currency, price, quantity, project,
	''' account. Importo and Euro are recomputed just before saving, so the stored amounts match
	''' price and quantity even if the user typed into them.
	''' </summary>
	Private Sub Command2_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command2.Click
		If IsNothing.IsNt(Descrizione.Text) = True Then
			Descrizione.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_Valuta) Then
			DCValute.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Prezzo.Text) Then
			Prezzo.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Quantita.Text) Then
			Quantita.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_Progetto) Then
			DcProgettoL.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_Conto) Then
			DCBItem.Focus()
			Exit Sub
		End If
		Dim Quanto As Decimal
		' Example: Prezzo 12,50 and Quantita 4 give Quanto 50, which Importo shows with two
		' decimals and no leading zero forced for fractions.
		Quanto = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)
		Importo.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
		' With C_Valuta 1001 the amount is copied to Euro unchanged; any other currency goes
		' through Cambio, which looks up a rate for DutyDate.
		If C_Valuta = 1001 Then
			Euro.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
		Else
			Euro.Text = FormatNumber(Cambio(), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
		End If
		' An error inside Salvataggio resumes at the next line here, so the grid is still
		' reloaded. CurrentRow and the scroll index are read before Ridimensiona so it can restore
		' them after rebinding the grid.
		On Error Resume Next
		Salvataggio()
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		Ridimensiona()
	End Sub
	''' <summary>
	''' Clears the form for a new entry through Azzera, which also drops the link to any row opened
	''' by a double-click.
	''' </summary>
	Private Sub Command3_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command3.Click
		C_Riga = 0
		Azzera()
	End Sub
	''' <summary>
	''' Exports the grid to Excel. GetExcel opens ExpForm.xlsx in the temp folder, Excel is made
	''' visible and sheet ExpForm is focused. Every grid cell is then copied through the clipboard
	''' and pasted at A1, rows and columns are resized, and the first pasted column is deleted.
	''' SalvaXls saves the result under the form's Name. Nothing happens while no project is
	''' selected, and the clipboard's previous content is replaced.
	''' </summary>
	Private Sub Command8_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command8.Click
		If IsNothing.IsNt(C_Progetto) Then
			Exit Sub
		End If
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		Dim NomeTabella As String
		Dim Ritorno As String

		Ritorno = VariabiliComuni.NomeFolderTemp & "\ExpForm.xlsx"
		GetExcel(Ritorno)
		MyXl.Application.Visible = True
		Ritorno = "ExpForm"

		FocusSheet(Ritorno)
		DataGrid1.SelectAll()
		System.Windows.Forms.Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
		xlSheet.Range("A1").Activate()
		xlSheet.Paste()
		xlSheet.Cells.Select()
		xlSheet.Cells.RowHeight = 14.4
		xlSheet.Cells.EntireColumn.AutoFit()
		xlSheet.Cells.EntireRow.AutoFit()
		xlSheet.Columns("A:A").Select()
		MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

		NomeTabella = Me.Name

		SalvaXls(NomeTabella)
	End Sub
	Private Sub FormattaCelleCespite(ByRef Rig As Integer)
		xlSheet.Range("A" & Rig & ":" & "B" & Rig).Select()
		With MyXl.Application.Selection
			.HorizontalAlignment = Excel.Constants.xlCenter
			.VerticalAlignment = Excel.Constants.xlBottom
			.WrapText = False
			.Orientation = 0
			.AddIndent = False
			.IndentLevel = 0
			.ShrinkToFit = False
			.ReadingOrder = Excel.Constants.xlContext
			.MergeCells = False
		End With
		MyXl.Application.Selection.Merge()

		With MyXl.Application.Selection.Interior
			.Pattern = Excel.Constants.xlSolid
			.PatternColorIndex = Excel.Constants.xlAutomatic
			.TintAndShade = 0.799981688894314
			.PatternTintAndShade = 0
		End With

		xlSheet.Range("A" & Rig & ":" & "B" & Rig).Select()
		MyXl.Application.ActiveCell.FormulaR1C1 = "Quota ammortamento su"

		xlSheet.Range("C" & Rig & ":" & "E" & Rig).Select()
		With MyXl.Application.Selection
			.HorizontalAlignment = Excel.Constants.xlCenter
			.VerticalAlignment = Excel.Constants.xlBottom
			.WrapText = False
			.Orientation = 0
			.AddIndent = False
			.IndentLevel = 0
			.ShrinkToFit = False
			.ReadingOrder = Excel.Constants.xlContext
			.MergeCells = False
		End With
		MyXl.Application.Selection.Merge()

		xlSheet.Range("F" & Rig).Select()
		With MyXl.Application.Selection.Interior
			.Pattern = Excel.Constants.xlSolid
			.PatternColorIndex = Excel.Constants.xlAutomatic
			.TintAndShade = 0.799981688894314
			.PatternTintAndShade = 0
		End With

		MyXl.Application.ActiveCell.FormulaR1C1 = "Fondo su"
		xlSheet.Range("G" & Rig & ":" & "I" & Rig).Select()

		With MyXl.Application.Selection
			.HorizontalAlignment = Excel.Constants.xlCenter
			.VerticalAlignment = Excel.Constants.xlBottom
			.WrapText = False
			.Orientation = 0
			.AddIndent = False
			.IndentLevel = 0
			.ShrinkToFit = False
			.ReadingOrder = Excel.Constants.xlContext
			.MergeCells = False
		End With
		MyXl.Application.Selection.Merge()
		' The border block always starts at row 16; for Rig 20 it covers A16:I20.
		xlSheet.Range("A16:I" & Rig).Select()
		xlSheet.Range("G" & Rig).Activate()
		MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
		MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone

		With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With

		With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With

		With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With

		With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With

		With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With

		With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
			.LineStyle = Excel.XlLineStyle.xlContinuous
			.ColorIndex = 0
			.Weight = Excel.XlBorderWeight.xlThin
		End With

	End Sub


	''' <summary>
	''' Fills the account combo with the accounts of the selected project. It leaves out any account
	''' listed in tipoanagrafica or TabellaContiUtiliTransfersHq and any whose ContoReport ends in
	''' .0. Option10 shows and sorts by the report code first, while Option11, Option12 and no
	''' option show and sort by name first. Without a project the filter uses the fixed id 10000001
	''' in place of C_Progetto.
	''' </summary>
	Private Sub CaricaDcBItem()
		If IsNothing.IsNt(C_Conto) Then
			C_Conto = 0
		End If
		If Option12.Checked Then
			sql = "SELECT  "
			sql &= vbCrLf & " Idconto, "
			sql &= vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql &= vbCrLf & " From conti "
			sql &= vbCrLf & " where ("
			If IsNothing.IsNt(C_Progetto) = False Then
				sql &= vbCrLf & " (idprogetto =  " & C_Progetto & ") "
			Else
				sql &= vbCrLf & " (idprogetto = 10000001) "
			End If
			sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql &= vbCrLf & " where t.idconto = conti.idconto)"
			sql &= vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
			sql &= vbCrLf & " where tt.idconto = conti.idconto)"
			' LIKE '%.0' matches codes ending in .0, so 4.0 is excluded while 4.1 and 4.10 stay.
			sql &= vbCrLf & " and not (contoreport like '%.0')"
			sql &= vbCrLf & " )"
			sql &= vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		ElseIf Option10.Checked Then
			sql = "SELECT  "
			sql &= vbCrLf & " Idconto, "
			sql &= vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql &= vbCrLf & " From conti "
			sql &= vbCrLf & " where ("
			If IsNothing.IsNt(C_Progetto) = False Then
				sql &= vbCrLf & " (idprogetto =  " & C_Progetto & ") "
			Else
				sql &= vbCrLf & " (idprogetto = 10000001) "
			End If
			sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql &= vbCrLf & " where t.idconto = conti.idconto)"
			sql &= vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
			sql &= vbCrLf & " where tt.idconto = conti.idconto)"
			sql &= vbCrLf & " and not (contoreport like '%.0')"
			sql &= vbCrLf & " )"
			sql &= vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
		ElseIf Option11.Checked Then
			sql = "SELECT  "
			sql &= vbCrLf & " Idconto, "
			sql &= vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql &= vbCrLf & " From conti "
			sql &= vbCrLf & " where ("
			If IsNothing.IsNt(C_Progetto) = False Then
				sql &= vbCrLf & " (idprogetto =  " & C_Progetto & ") "
			Else
				sql &= vbCrLf & " (idprogetto = 10000001) "
			End If
			sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql &= vbCrLf & " where t.idconto = conti.idconto)"
			sql &= vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
			sql &= vbCrLf & " where tt.idconto = conti.idconto)"
			sql &= vbCrLf & " and not (contoreport like '%.0')"
			sql &= vbCrLf & " )"
			sql &= vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


		Else
			sql = "SELECT  "
			sql &= vbCrLf & " Idconto, "
			sql &= vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql &= vbCrLf & " From conti "
			sql &= vbCrLf & " where ("
			If IsNothing.IsNt(C_Progetto) = False Then
				sql &= vbCrLf & " (idprogetto =  " & C_Progetto & ") "
			Else
				sql &= vbCrLf & " (idprogetto = 10000001) "
			End If
			sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica T"
			sql &= vbCrLf & " where t.idconto = conti.idconto)"
			sql &= vbCrLf & " and not exists (select idconto from TabellaContiUtiliTransfersHq tT"
			sql &= vbCrLf & " where tt.idconto = conti.idconto)"
			sql &= vbCrLf & " and not (contoreport like '%.0')"
			sql &= vbCrLf & " )"
			sql &= vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
		End If
		' CaricaCB gets NomeConto and idconto as the columns to use. The text is then set to the
		' description of C_Conto, so the earlier choice stays visible after a reload.
		CaricaValoriControlli.CaricaCB(DCBItem, sql, "NomeConto", "idconto")
		On Error Resume Next
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
	End Sub

	''' <summary>
	''' Lists every currency by description and shows C_Valuta, which is set to 1001 first when
	''' IsNothing.IsNt reports it empty.
	''' </summary>
	Private Sub CaricaDcValute()
		If IsNothing.IsNt(C_Valuta) Then
			C_Valuta = 1001
		End If
		sql = "select ID, descrizione from Valute order by descrizione"
		CaricaValoriControlli.CaricaCB(DCValute, sql, "Descrizione", "ID")
		On Error Resume Next
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
	End Sub


	''' <summary>
	''' Loads the double-clicked row back into the form for editing; C_Riga takes the row's
	''' IdAutonumber, so the next save updates that row. The id columns read here are hidden by
	''' Ridimensiona but must stay in its SELECT. The combos' texts are then refreshed from their
	''' ids. When price and quantity are present, Importo and Euro are recomputed the same way as in
	''' Command2_Click.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid1.DoubleClick
		Dim Quanto As Decimal
		Dim Texo1 As Boolean = IsNothing.IsNt(DataGrid1.Rows.Count)
		If Texo1 Then Exit Sub
		Dim row As DataGridViewRow = DataGrid1.Rows(DataGrid1.CurrentRow.Index)
		C_Riga = row.Cells("IdAutonumber").Value
		DutyDate.Text = row.Cells("DutyDate").Value
		C_SedeAmm = row.Cells("idsede").Value
		C_Conto = row.Cells("idconto").Value
		C_Procedura = row.Cells("idProcedura").Value
		C_Valuta = row.Cells("IdValuta").Value
		Descrizione.Text = row.Cells("Descrizione").Value
		Quantita.Text = FormatNumber(row.Cells("Quantita").Value, 2)
		Prezzo.Text = FormatNumber(row.Cells("Prezzo").Value, 2)

		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DCTipoAcq.Text = CaricaValore("CespitiTipoBene", "Descrizione", "ID", C_TipoAcq)
		DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		If IsNothing.IsNt(Prezzo.Text) = False And IsNothing.IsNt(Quantita.Text) = False Then
			Quanto = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)
			Importo.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			If C_Valuta = 1001 Then
				Euro.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			Else
				Euro.Text = FormatNumber(Cambio(), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
			End If
		End If
	End Sub


	''' <summary>
	''' F15 with no Shift recomputes the amounts and then asks F_Procedura for the procedure that
	''' fits the Euro amount, the purchase date and the project's funder. eventArgs.Shift converts
	''' to 0 only when Shift is not held. The handler stops before the lookup when Euro or the
	''' project is empty.
	''' </summary>
	Private Sub DcProcAcq_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProcAcq.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.Shift
		Dim Quanto As Decimal
		If KeyCode = System.Windows.Forms.Keys.F15 And Shift = 0 Then
			If IsNothing.IsNt(Prezzo.Text) = False And IsNothing.IsNt(Quantita.Text) = False Then
				Quanto = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)
				Importo.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				If C_Valuta = 1001 Then
					Euro.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				Else
					Euro.Text = FormatNumber(Cambio(), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				End If
			End If
			If IsNothing.IsNt(Euro.Text) = True Then Exit Sub
			If IsNothing.IsNt(C_Progetto) Then
				Exit Sub
			End If
			Dim wDutyDate As Date
			If Not IsNothing.IsNt(DutyDate.Text) Then
				' DateSerial over the year, month and day rebuilds DutyDate as a date with no time
				' part; when that is not available the else branch below uses Today.
				wDutyDate = DateSerial(Year(DutyDate.Text), Month(DutyDate.Text), Day(DutyDate.Text))
			End If
			If Not IsNothing.IsNt(wDutyDate) Then
				' F_Procedura gets the Euro text, the unit Euro, the date, the value 1 and the
				' funder name from F_Finanziatore(F_IdFinanziatore(C_Progetto)). When it yields no
				' procedure, the combo shows an error message in place of a name.
				C_Procedura = F_Procedura(Euro.Text, "Euro", wDutyDate, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
			Else
				C_Procedura = F_Procedura(Euro.Text, "Euro", (Today), 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
			End If
			If Not IsNothing.IsNt(C_Procedura) Then
				DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
			Else
				DcProcAcq.Text = "Parametri valore, Valuta o data errati"
			End If
		End If
	End Sub
	''' <summary>
	''' Stores the chosen kind of purchase in C_TipoAcq, which CaricaDcProcAcq uses to narrow the
	''' procedure list, and moves to the currency when a procedure is already set.
	''' </summary>
	Private Sub DcTipoAcq_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCTipoAcq.SelectionChangeCommitted
		If DCTipoAcq.SelectedValue Is Nothing Then Exit Sub
		C_TipoAcq = DCTipoAcq.SelectedValue
		DCTipoAcq.Text = DCTipoAcq.GetItemText(DCTipoAcq.SelectedItem)
		If IsNothing.IsNt(C_Procedura) = False Then
			DCValute.Focus()
		End If
	End Sub
	''' <summary>
	''' Lists all kinds of purchase from CespitiTipoBene by description and shows the one matching
	''' C_TipoAcq.
	''' </summary>
	Private Sub CaricaDcTipoAcq()
		If IsNothing.IsNt(C_TipoAcq) Then
			C_TipoAcq = 0
		End If
		sql = "SELECT  "
		sql &= vbCrLf & " ID, "
		sql &= vbCrLf & " Descrizione "
		sql &= vbCrLf & " From CespitiTipoBene "
		sql &= vbCrLf & " ORDER BY Descrizione"
		CaricaValoriControlli.CaricaCB(DCTipoAcq, sql, "Descrizione", "ID")
		On Error Resume Next
		DCTipoAcq.Text = CaricaValore("CespitiTipoBene", "Descrizione", "ID", C_TipoAcq)
	End Sub
	''' <summary>
	''' Selecting the whole text on entry lets typing replace the shown value; the other Enter
	''' handlers below do the same.
	''' </summary>
	Private Sub DcTipoAcq_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCTipoAcq.Enter
		With DCTipoAcq
			DCTipoAcq.Select(0, Len(DCTipoAcq.Text))
		End With
	End Sub
	''' <summary>
	''' Enter confirms the current C_TipoAcq, rewrites its description and moves on to the currency;
	''' it does nothing while no kind is set.
	''' </summary>
	Private Sub DcTipoAcq_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCTipoAcq.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_TipoAcq) Then
				DCTipoAcq.Text = CaricaValore("CespitiTipoBene", "Descrizione", "ID", C_TipoAcq)
				DCValute.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Takes the chosen currency id into C_Valuta, which decides in the amount handlers whether
	''' Cambio is used, then moves to the price.
	''' </summary>
	Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
		If DCValute.SelectedValue Is Nothing Then Exit Sub
		C_Valuta = DCValute.SelectedValue
		DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
		If IsNothing.IsNt(C_Valuta) = False Then
			Prezzo.Focus()
		End If
	End Sub
	''' <summary>
	''' On entry an empty C_Valuta becomes 1001 and the combo shows its description.
	''' </summary>
	Private Sub DCValute_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCValute.Enter
		If IsNothing.IsNt(C_Valuta) Then
			C_Valuta = 1001
		End If
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		With DCValute
			DCValute.Select(0, Len(DCValute.Text))
		End With
	End Sub
	Private Sub DCValute_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_Valuta) Then
				DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
				Prezzo.Focus()
			End If
		End If
	End Sub


	''' <summary>
	''' On leaving Euro, the purchase procedure is looked up again from the Euro amount, possibly
	''' edited by hand, with the same steps as F15 in DcProcAcq_KeyUp.
	''' </summary>
	Private Sub Euro_Leave(eventSender As Object, eventArgs As EventArgs) Handles Euro.Leave
		If IsNothing.IsNt(Euro.Text) Then
			Exit Sub
		End If
		If IsNothing.IsNt(C_Progetto) Then
			Exit Sub
		End If
		Dim wDutyDate As Date
		If Not IsNothing.IsNt(DutyDate.Text) Then
			wDutyDate = DateSerial(Year(DutyDate.Text), Month(DutyDate.Text), Day(DutyDate.Text))
		End If
		If Not IsNothing.IsNt(wDutyDate) Then
			C_Procedura = F_Procedura(Euro.Text, "Euro", wDutyDate, 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
		Else
			C_Procedura = F_Procedura(Euro.Text, "Euro", (Today), 1, F_Finanziatore(F_IdFinanziatore(C_Progetto)))
		End If
		If Not IsNothing.IsNt(C_Procedura) Then
			DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
		Else
			DcProcAcq.Text = "Parametri valore, Valuta o data errati"
		End If
	End Sub


	''' <summary>
	''' Fills the procedure combo with the procedures of the project's funder, or of funder ONG when
	''' the project has none, each shown as funder plus description. The list is narrowed to
	''' C_TipoAcq when that is set. Single quotes in the funder name are doubled so they stay inside
	''' the SQL literal.
	''' </summary>
	Private Sub CaricaDcProcAcq()
		If IsNothing.IsNt(C_Procedura) Then
			C_Procedura = 0
		End If
		sql = "SELECT  "
		sql &= vbCrLf & " ID, "
		sql &= vbCrLf & " Finanziatore + ' ' + Descrizione AS Descrizione"
		sql &= vbCrLf & " From CespitiProceduraAcquisti "
		If Not IsNothing.IsNt(F_Finanziatore(F_IdFinanziatore(C_Progetto))) Then
			sql &= vbCrLf & " where finanziatore like '" & Replace(F_Finanziatore(F_IdFinanziatore(C_Progetto)), "'", "''") & "'"
		Else
			sql &= vbCrLf & " where finanziatore like 'ONG'"
		End If
		If Not IsNothing.IsNt(C_TipoAcq) Then
			' A where clause is always added above, so this test always takes the and branch; for
			' funder X and C_TipoAcq 3 the filter reads where finanziatore like 'X' and idtipo =
			' 3.
			If InStr(1, sql, "where") <> 0 Then
				sql &= vbCrLf & " and "
			Else
				sql &= vbCrLf & " where "
			End If
			sql &= vbCrLf & " idtipo = " & C_TipoAcq
		End If
		sql &= vbCrLf & " ORDER BY Finanziatore + ' ' + Descrizione"
		CaricaValoriControlli.CaricaCB(DcProcAcq, sql, "Descrizione", "ID")
		On Error Resume Next
		' With no C_Procedura the combo text shows the same message as a failed F_Procedura
		' lookup.
		If Not IsNothing.IsNt(C_Procedura) Then
			DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
		Else
			DcProcAcq.Text = "Parametri valore, Valuta o data errati"
		End If
	End Sub
	''' <summary>
	''' Stores the chosen procedure id and jumps to Command2, so a selection here leads straight to
	''' saving.
	''' </summary>
	Private Sub DcProcAcq_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProcAcq.SelectionChangeCommitted
		If DcProcAcq.SelectedValue Is Nothing Then Exit Sub
		C_Procedura = DcProcAcq.SelectedValue
		DcProcAcq.Text = DcProcAcq.GetItemText(DcProcAcq.SelectedItem)
		If IsNothing.IsNt(C_Procedura) = False Then
			Command2.Focus()
		End If
	End Sub

	Private Sub DcProcAcq_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DcProcAcq.Enter
		With DcProcAcq
			DcProcAcq.Select(0, Len(DcProcAcq.Text))
		End With
	End Sub
	Private Sub DcProcAcq_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DcProcAcq.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_Procedura) Then
				DcProcAcq.Text = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
				Command2.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Keeps the grid 29 pixels narrower than the form, with its bottom 40 pixels above the form's
	''' bottom, and stretches Label21 across the top at x 0, y 0. Errors during the resize are
	''' ignored.
	''' </summary>
	Private Sub ControlloProceduraAcquisto_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
		On Error Resume Next
		DataGrid1.Width = Me.Width - 29
		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
		DataGrid1.Height = Me.Height - DataGrid1.Top - 40
	End Sub
	Private Sub ControlloProceduraAcquisto_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
		Back_Form()
	End Sub


	''' <summary>
	''' Each option clears the other two and reloads the account list in its own order. Only the
	''' newly checked option reloads, since the cleared ones see Checked False.
	''' </summary>
	Private Sub Option10_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option10.CheckedChanged
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
			CaricaDcBItem()
		End If
	End Sub
	Private Sub Option11_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
			CaricaDcBItem()
		End If
	End Sub
	Private Sub Option12_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
			CaricaDcBItem()
		End If
	End Sub

	''' <summary>
	''' Stores the chosen account id in C_Conto and moves on to the kind of purchase.
	''' </summary>
	Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
		If DCBItem.SelectedValue Is Nothing Then Exit Sub
		C_Conto = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
		If IsNothing.IsNt(C_Conto) = False Then
			DCTipoAcq.Focus()
		End If
	End Sub
	''' <summary>
	''' The account list is rebuilt on every entry, so it reflects the current project and sort
	''' option.
	''' </summary>
	Private Sub DCBItem_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCBItem.Enter
		If IsNothing.IsNt(C_Conto) Then
			C_Conto = 0
		End If
		CaricaDcBItem()
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
		With DCBItem
			DCBItem.Select(0, Len(DCBItem.Text))
		End With
	End Sub
	Private Sub DCBItem_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_Conto) Then
				DCTipoAcq.Focus()
			End If
		End If
	End Sub

	''' <summary>
	''' Stores the chosen project in C_Progetto and, through Ridimensiona, reloads the procedure
	''' list and the grid for it before moving to Descrizione.
	''' </summary>
	Private Sub DcProgettoL_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
		C_Progetto = DcProgettoL.SelectedValue
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		If IsNothing.IsNt(C_Progetto) = False Then
			Ridimensiona()
			Descrizione.Focus()
		End If
	End Sub
	''' <summary>
	''' Lists projects by short title; when Id_Progetto is set, the list holds only that project.
	''' </summary>
	Private Sub CaricaDcProgettiL()
		If IsNothing.IsNt(C_Progetto) Then
			C_Progetto = 0
		End If

		sql = "SELECT ID, titolobreve,Description, Type, Number, IdDateStart, IdDateEnd From progetti  "

		If IsNothing.IsNt(Id_Progetto) = False Then
			sql &= vbCrLf & " where  ID =  " & Id_Progetto
		End If
		sql &= vbCrLf & " order by titolobreve"

		CaricaValoriControlli.CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
		On Error Resume Next
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
	End Sub

	Private Sub DcProgettoL_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		If IsNothing.IsNt(C_Progetto) Then
			C_Progetto = 0
		End If
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		With DcProgettoL
			DcProgettoL.Select(0, Len(DcProgettoL.Text))
		End With
	End Sub
	Private Sub DcProgettoL_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_Progetto) Then
				Ridimensiona()
				Descrizione.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' F8 narrows the project list to open projects (chiuso 0 or null) whose short title contains
	''' the typed text; F9 lists every project, closed ones included. The query has no where before
	''' the InStr test, so the F8 branch always adds one. In both cases the text is reset to
	''' C_Progetto's title and selected.
	''' </summary>
	Private Sub DcProgettoL_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProgettoL.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.Shift
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") <> 0 Then
				sql &= vbCrLf & " and "
			Else
				sql &= vbCrLf & " where "
			End If
			sql &= vbCrLf & " titolobreve like '%" & ModuliUniversali.Controlla_Likestringa((DcProgettoL.Text)) & "%' "
			sql &= vbCrLf & "  and (chiuso=0 or chiuso is null )  order by titolobreve"
			CaricaValoriControlli.CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			With DcProgettoL
				DcProgettoL.Select(0, Len(DcProgettoL.Text))
			End With
		End If


		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			sql &= vbCrLf & "    order by titolobreve"
			CaricaValoriControlli.CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			With DcProgettoL
				DcProgettoL.Select(0, Len(DcProgettoL.Text))
			End With
		End If

	End Sub
	''' <summary>
	''' Lists all branches by city and shows the one matching C_SedeAmm.
	''' </summary>
	Private Sub CaricaDcSedi()
		If IsNothing.IsNt(C_SedeAmm) Then
			C_SedeAmm = 0
		End If
		sql = "SELECT  "
		sql &= vbCrLf & " Idsede, "
		sql &= vbCrLf & " città "
		sql &= vbCrLf & " From elencosedi "
		sql &= vbCrLf & " ORDER BY città"
		CaricaValoriControlli.CaricaCB(DCSede, sql, "Città", "idsede")
		On Error Resume Next
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
	End Sub

	''' <summary>
	''' Leaving the project combo with a project set rebuilds the account list for that project.
	''' </summary>
	Private Sub DcProgettoL_Leave(eventSender As Object, eventArgs As EventArgs) Handles DcProgettoL.Leave
		If IsNothing.IsNt(C_Progetto) = False Then
			CaricaDcBItem()
			On Error Resume Next
		End If
	End Sub


	''' <summary>
	''' Stores the chosen branch in C_SedeAmm and moves on to the account.
	''' </summary>
	Private Sub DCSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSede.SelectionChangeCommitted
		If DCSede.SelectedValue Is Nothing Then Exit Sub
		C_SedeAmm = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		If IsNothing.IsNt(C_SedeAmm) = False Then
			DCBItem.Focus()
		End If
	End Sub
	Private Sub DCSede_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCSede.Enter
		With DCSede
			DCSede.Select(0, Len(DCSede.Text))
		End With
	End Sub
	Private Sub DCSede_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_SedeAmm) Then
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				DCBItem.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Captions are translated first, then the lists are filled. C_Progetto takes Id_Progetto only
	''' after CaricaDcProcAcq has run, so Ridimensiona comes last: it calls CaricaDcProcAcq again
	''' and builds the procedure list and the grid for that project. Errors during loading are
	''' ignored.
	''' </summary>
	Private Sub ControlloProceduraAcquisto_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
		On Error Resume Next
		TraduciFormControlloProceduraAcquisto()
		CaricaDcProgettiL()
		CaricaDcSedi()
		CaricaDcValute()
		CaricaDcProcAcq()
		If IsNothing.IsNt(Id_Progetto) = False Then
			C_Progetto = Id_Progetto
		End If
		Ridimensiona()
	End Sub
	Private Sub DutyDate_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DutyDate.Enter
		With DutyDate
			.Select(0, Len(.Text))
		End With

	End Sub
	''' <summary>
	''' Enter or Tab passes the text to Formatta_data. When wWData comes back True, wdata replaces
	''' the field and focus moves to the branch. When it is False and wdata is not empty, the text
	''' is selected and focus stays for correction.
	''' </summary>
	Private Sub DutyDate_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DutyDate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		Dim wdata As String
		Dim wWData As Boolean

		If KeyAscii = 13 Or KeyAscii = 9 Then
			wdata = DutyDate.Text
			Formatta_data(wdata, wWData)
			If wWData = False And Not IsNothing.IsNt(wdata) Then
				With DutyDate
					.Select(0, Len(.Text))
				End With
				DutyDate.Focus()

			ElseIf wWData = True Then
				DutyDate.Text = wdata
				DCSede.Focus()
			End If

		End If
		' KeyAscii is not changed in this handler, so the key passes on as typed and Handled is
		' set only for a null character.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Descrizione_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Descrizione.Enter
		With Descrizione
			.Select(0, Len(.Text))
		End With
	End Sub


	''' <summary>
	''' Tab moves to the purchase date; other keys pass through unchanged.
	''' </summary>
	Private Sub Descrizione_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 9 Then
			If Not IsNothing.IsNt(Descrizione) = True Then
				DutyDate.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Command4_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	Private Sub Prezzo_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Prezzo.Enter
		With Prezzo
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Enter or Tab normalizes the price through the shared ImportoConVirgola and ControllaVirgola
	''' and shows it with two decimals, or 0,00 when empty. Importo and Euro are then recomputed as
	''' in Command2_Click, and focus moves to the quantity. Errors are ignored, so a failing step is
	''' skipped and focus still moves on.
	''' </summary>
	Private Sub Prezzo_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Prezzo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim Quanto As Decimal
			On Error Resume Next

			If IsNothing.IsNt(Prezzo.Text) = False Then
				ImportoConVirgola = Prezzo.Text
				ControllaVirgola(ImportoConVirgola)
				Prezzo.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Prezzo.Text = "0,00"
			End If
			If IsNothing.IsNt(Prezzo.Text) = False And IsNothing.IsNt(Quantita.Text) = False Then
				Quanto = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)
				Importo.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				If C_Valuta = 1001 Then
					Euro.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				Else
					Euro.Text = FormatNumber(Cambio(), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				End If
			End If
			Quantita.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Euro_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Euro.Enter
		With Euro
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Enter or Tab normalizes a hand-typed Euro amount and shows it with two decimals, or 0,00
	''' when empty, without recomputing it from the price. Moving focus to the procedure combo then
	''' fires Euro_Leave, which looks up the procedure for this amount.
	''' </summary>
	Private Sub Euro_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Euro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			If Not IsNothing.IsNt(Euro.Text) Then
				ImportoConVirgola = Euro.Text
				ControllaVirgola(ImportoConVirgola)
				Euro.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Euro.Text = "0,00"
			End If
			DcProcAcq.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Quantita_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Quantita.Enter
		With Quantita
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Same steps as Prezzo_KeyPress, applied to the quantity, after which focus goes to Euro.
	''' </summary>
	Private Sub Quantita_KeyPress(eventSender As Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Quantita.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			If Not IsNothing.IsNt(Quantita.Text) Then
				ImportoConVirgola = Quantita.Text
				ControllaVirgola(ImportoConVirgola)
				Quantita.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Quantita.Text = "0,00"
			End If
			Dim Quanto As Decimal
			If IsNothing.IsNt(Prezzo.Text) = False And IsNothing.IsNt(Quantita.Text) = False Then
				Quanto = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)
				Importo.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				If C_Valuta = 1001 Then
					Euro.Text = FormatNumber(Quanto, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				Else
					Euro.Text = FormatNumber(Cambio(), 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
				End If
			End If
			Euro.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Converts Importo into Euro by the rate valid on DutyDate for the currency shown in DCValute.
	''' It returns 0 when the currency text or the date is missing, when no rate row matches, or
	''' when the rate is empty. The rate table is CambiUIC or CambiInfoEuro, as
	''' ValutaIdeale.F_UsaUic decides. The period must contain the date with both ends inclusive,
	''' and ORDER BY Inizio desc puts the latest-starting period first.
	''' </summary>
	Private Function Cambio() As Decimal
		Cambio = 0
		If IsNothing.IsNt(DCValute.Text) Then Exit Function

		Dim wMydate As Date
		If Not IsNothing.IsNt(DutyDate.Text) Then
			wMydate = DateSerial(Year(CType(DutyDate.Text, Date)), Month(DutyDate.Text), Day(DutyDate.Text))
		End If
		If Not IsDate(wMydate) Or IsNothing.IsNt(wMydate) Then Exit Function
		sql = "select * from "
		If ValutaIdeale.F_UsaUic Then
			sql &= vbCrLf & " CambiUIC  "
		Else
			sql &= vbCrLf & " CambiInfoEuro  "
		End If

		sql &= vbCrLf & " where ("
		sql &= vbCrLf & " (inizio <" & StringaData(wMydate) & vbCrLf & " or inizio = " & StringaData(wMydate) & ")"
		sql &= vbCrLf & " and  "
		sql &= vbCrLf & " (fine >" & StringaData(wMydate) & vbCrLf & " or fine = " & StringaData(wMydate) & ")"
		sql &= vbCrLf & ") AND "
		sql &= vbCrLf & " ("
		' The text shown in DCValute, not the id in C_Valuta, is compared with isoValuta.
		sql &= vbCrLf & " isoValuta = '" & Replace(DCValute.Text, "'", "''")
		sql &= "' )"
		sql &= vbCrLf & " ORDER BY Inizio desc"

		Dim rrcd30n, myvaluta As Decimal
		myvaluta = 0
		' Only a C_Valuta above 1001 takes Importo as the amount; otherwise myvaluta stays 0 and
		' so does the result.
		If Not IsNothing.IsNt(Importo.Text) And C_Valuta > 1001 Then myvaluta = CDec(Importo.Text)

		' rrcd21Status and rrcd30 refer to the same recordset object, so the EOF and field reads
		' below see the rows just opened.
		Dim rrcd21Status As ADODB.Recordset = rrcd30
		rrcd21Status.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		On Error Resume Next
		If rrcd30.EOF Or rrcd30.BOF Then
			Cambio = 0

		Else

			' The rate is scaled to a whole number of millionths, and the division below scales
			' back, so the result is the amount divided by the rate rounded to six decimals.
			If Not IsNothing.IsNt(rrcd30.Fields("Tasso").Value) Then rrcd30n = Math.Round(rrcd30.Fields("Tasso").Value * 1000000)

			If IsNothing.IsNt(rrcd30n) Then
				Cambio = 0

			Else
				' Example: Importo 100 and Tasso 1.25 give rrcd30n 1250000, and 100 / 1250000 *
				' 1000000 = 80.00.
				Cambio = Math.Round((myvaluta + CDec(0)) / rrcd30n * 1000000, 2)
			End If
		End If



		rrcd21Status.Close()

	End Function
	''' <summary>
	''' Rebuilds the procedure list and reloads the grid with every saved line whose account belongs
	''' to C_Progetto, ordered by date, account code and description; it does nothing without a
	''' project. The inner joins drop lines whose currency, account or branch has no match. The rows
	''' are read into a DataTable over the SqlClient connection cs and bound through a
	''' BindingSource, and each header gets an auto-filter cell.
	''' </summary>
	Private Sub Ridimensiona()
		If IsNothing.IsNt(C_Progetto) Then
			Exit Sub
		End If
		CaricaDcProcAcq()

		sql = "SELECT  "
		sql &= vbCrLf & " CA.IdAutonumber"
		sql &= vbCrLf & " , CA.DutyDate"
		sql &= vbCrLf & " , CA.Descrizione"
		sql &= vbCrLf & " , conti.ContoReport "
		sql &= vbCrLf & " , conti.NomeConto "
		sql &= vbCrLf & " , valute.Descrizione AS Curr"
		sql &= vbCrLf & " , CA.Quantita"
		sql &= vbCrLf & " , CA.Prezzo"
		sql &= vbCrLf & " , CA.Amount"
		sql &= vbCrLf & " , CA.AmountEuro"
		sql &= vbCrLf & " , ElencoSedi.Città "
		sql &= vbCrLf & " , CA.idsede"
		sql &= vbCrLf & " , CA.idconto"
		sql &= vbCrLf & " , CA.idFornitore"
		sql &= vbCrLf & " , CA.IdProcedura"
		sql &= vbCrLf & " , CA.IdValuta"
		sql &= vbCrLf & " FROM         ControlloProceduraAcquisti AS CA "
		sql &= vbCrLf & " INNER JOIN valute ON CA.IdValuta = valute.Id "
		sql &= vbCrLf & " INNER JOIN    conti ON CA.IdConto = conti.IdConto"
		sql &= vbCrLf & " INNER JOIN elencosedi ON CA.IdSede = elencosedi.IdSede "
		sql &= vbCrLf & " LEFT OUTER JOIN CespitiProceduraAcquisti AS CP ON CP.ID = CA.IdProcedura "
		sql &= vbCrLf & " LEFT OUTER JOIN CespitiTipoBene AS CT ON CT.ID = CP.IdTipo "
		sql &= vbCrLf & " where conti.idprogetto = " & C_Progetto
		sql &= vbCrLf & " ORDER BY"
		sql &= vbCrLf & "  CA.DutyDate"
		sql &= vbCrLf & " , conti.ContoReport "
		sql &= vbCrLf & " , CA.Descrizione"
		Apri_Cs()
		Dim dataReader As System.Data.IDataReader
		Dim DataTable As DataTable = New DataTable
		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		StringaExportDataGrid1 = Command01.CommandText
		DataTable.Clear()
		dataReader = Command01.ExecuteReader
		DataTable.Load(dataReader)
		Command01.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim Source As New System.Windows.Forms.BindingSource(DataTable, Nothing)
		' ReadOnly stays False while binding and is set to True only after the columns are
		' configured.
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = Source
		If Not DataGrid1.DataSource Is Nothing Then
			For Each column As DataGridViewColumn In DirectCast(DataGrid1.Columns, IEnumerable)
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		' Row height 19 matches what F12 in DataGrid1_KeyUp restores.
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command01)
		DataGrid1.ReadOnly = True
		On Error Resume Next
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
		Next
		' The layout follows the SELECT order. Column 0, IdAutonumber, is hidden. Columns 1 to 5
		' are date, description, account code, account name and currency. Columns 6 to 9 are
		' quantity, price, amount and Euro amount, formatted #,##0.00 and right-aligned. Column 10
		' is the city, and columns 11 onward are the ids read by DataGrid1_DoubleClick, kept
		' hidden.
		DataGrid1.Columns(0).Visible = False

		DataGrid1.Columns(1).Width = 100
		DataGrid1.Columns(2).Width = 400
		DataGrid1.Columns(3).Width = 100
		DataGrid1.Columns(4).Width = 200
		DataGrid1.Columns(5).Width = 70
		DataGrid1.Columns(6).Width = 70
		DataGrid1.Columns(7).Width = 90
		For i = 6 To 9
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		DataGrid1.Columns(10).Width = 120
		For i = 11 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).Visible = False
		Next
		On Error Resume Next


		' Errors are ignored here because an empty grid has no row 0. When Command2_Click saved a
		' position, the grid scrolls back to PosStart1 and selects row PosDgv1 in place of the
		' first row.
		DataGrid1.Rows(0).Selected = False
		If Not IsNothing.IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
	End Sub

	Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next

		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		If eventArgs.KeyCode = Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next

		End If
	End Sub

	''' <summary>
	''' Sets the captions for Id_LinguaClient EN, ES, PO or FR; any other value gets the captions of
	''' the last branch. Errors are ignored.
	''' </summary>
	Private Sub TraduciFormControlloProceduraAcquisto()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Me.Label1.Text = "Kind of purchase"
				Me.Label21.Text = "Control Purchase Procedures - Insertion"
				Me.Label24.Text = "Project A ----> Z"
				Me.Label25.Text = "Digits - B.Items"
				Me.Label26.Text = "Clear filters"
				Me.Label6.Text = "Purchase procedures"
				Me.lblLabels0.Text = "Account"
				Me.lblLabels1.Text = "Description:"
				Me.lblLabels2.Text = "Currency"
				Me.lblLabels3.Text = "Euro"
				Me.lblLabels4.Text = "Unit Price"
				Me.lblLabels5.Text = "Field"
				Me.lblLabels6.Text = "Quantity"
				Me.lblLabels7.Text = "Amount"
				Me.lblLabels8.Text = "Purchase Date"
				Me.lblLabels9.Text = "Project"
			Case "ES"
				Me.Label1.Text = "Compra Tipo"
				Me.Label21.Text = "Procedimientos de Control de la compra - Inserción"
				Me.Label24.Text = "Proyecto A ----> Z"
				Me.Label25.Text = "Dígitos - B.Itens"
				Me.Label26.Text = "Limpiar Filtros"
				Me.Label6.Text = "Procedimientos de compra"
				Me.lblLabels0.Text = "Cuenta"
				Me.lblLabels1.Text = "Descripción:"
				Me.lblLabels2.Text = "Moneda"
				Me.lblLabels3.Text = "Euro"
				Me.lblLabels4.Text = "Precio Unitario"
				Me.lblLabels5.Text = "Oficina cargado"
				Me.lblLabels6.Text = "Cantidad"
				Me.lblLabels7.Text = "Importe"
				Me.lblLabels8.Text = "Fecha de compra"
				Me.lblLabels9.Text = "Proyecto"
			Case "PO"
				Me.Label1.Text = "Tipo de Compra"
				Me.Label21.Text = "Procedimentos de Controle comprar - Inserção"
				Me.Label24.Text = "Projeto A ----> Z"
				Me.Label25.Text = "Dígitos - B.Artículos"
				Me.Label26.Text = "Limpar filtros"
				Me.Label6.Text = "Procedim. de Compra"
				Me.lblLabels0.Text = "Conta"
				Me.lblLabels1.Text = "Descrição:"
				Me.lblLabels2.Text = "Moeda"
				Me.lblLabels3.Text = "Euro"
				Me.lblLabels4.Text = "Preço Unitário"
				Me.lblLabels5.Text = "Filial debitado"
				Me.lblLabels6.Text = "Quantidade"
				Me.lblLabels7.Text = "Valor"
				Me.lblLabels8.Text = "Data De Compra"
				Me.lblLabels9.Text = "Projeto"
			Case "FR"
				Me.Label1.Text = "Type d'achat"
				Me.Label21.Text = "Procédures de contrôle achètent - Insertion"
				Me.Label24.Text = "Projet A ----> Z"
				Me.Label25.Text = "Chiffres - B.Items"
				Me.Label26.Text = "Effacer les filtres"
				Me.Label6.Text = "Procédures d'achat"
				Me.lblLabels0.Text = "Compte"
				Me.lblLabels1.Text = "Description:"
				Me.lblLabels2.Text = "Devise"
				Me.lblLabels3.Text = "Euro"
				Me.lblLabels4.Text = "Prix " & ChrW(&H200B) & ChrW(&H200B) & "Unitaire"
				Me.lblLabels5.Text = "Branche débité"
				Me.lblLabels6.Text = "Quantité"
				Me.lblLabels7.Text = "Montant"
				Me.lblLabels8.Text = "Date D'Achat"
				Me.lblLabels9.Text = "Projet"
			Case Else
				Me.Label1.Text = "Tipo Acquisto"
				Me.Label21.Text = "Controllo Procedure acquisto - Inserimento"
				Me.Label24.Text = "Progetto A---->Z"
				Me.Label25.Text = "Digit B.Items"
				Me.Label26.Text = "Elimina Filtri"
				Me.Label6.Text = "Proc.Acquisto"
				Me.lblLabels0.Text = "Conto"
				Me.lblLabels1.Text = "Descrizione:"
				Me.lblLabels2.Text = "Valuta"
				Me.lblLabels3.Text = "Euro"
				Me.lblLabels4.Text = "Prezzo Unitario"
				Me.lblLabels5.Text = "Field"
				Me.lblLabels6.Text = "Quantità"
				Me.lblLabels7.Text = "Importo"
				Me.lblLabels8.Text = "Data Acquisto"
				Me.lblLabels9.Text = "Progetto"
		End Select
	End Sub
End Class
