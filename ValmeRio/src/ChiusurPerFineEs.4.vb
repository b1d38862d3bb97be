' Lets the user pick an account item and a currency, computes account balances from PartitaDoppia,
' and shows the NomeTabellaCCG work table in an editable grid. The Enter key moves focus from
' DataBItem to DataValute to Button2CCG. The chosen currency is kept in C_valuta:
' SelectionChangeCommitted writes it, the Delete key clears it, and the other handlers read it to
' refresh the combo text. The balance functions read the current row of rrcd1 and the date in
' DataFine, so both must be set before they are called. Prepara_inserimento empties the work
' table, and RidimensionaCCG reloads it into DataGridCCG while keeping the scroll position and the
' selected row.
Imports System.Drawing
Imports System.Data.SqlClient

Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' On entry, the box shows the account name plus its report code, looked up by C_ContoF, with
	''' all of it selected so any typing replaces it.
	''' </summary>
	Private Sub DataBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataBItem.Enter
		DataBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoF)
		DataBItem.Select(0, Len(DataBItem.Text))
	End Sub

	Private Sub DataBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataBItem.KeyPress
		' Enter (code 13) is marked handled so it is not processed further, and focus moves to the
		' currency combo.
		If Asc(e.KeyChar) = 13 Then
			e.Handled = True
			DataValute.Focus()
		End If
	End Sub

	''' <summary>
	''' Lists only currencies used by at least one PartitaDoppia row, through the EXISTS subquery.
	''' Descrizione is the display text and ID is the value, and the combo then shows the
	''' description for the current C_valuta.
	''' </summary>
	Private Sub CaricaValute()
		sql = "select ID, descrizione from valute PP where exists (select idValuta from PartitaDoppia P where P.idValuta = PP.id)  order by descrizione"
		CaricaValoriControlli.CaricaCB3(DataValute, sql, "Descrizione", "ID")
		On Error Resume Next
		DataValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_valuta)
	End Sub

	''' <summary>
	''' Each time focus enters, the text is reset to the description for C_valuta, so typed text
	''' that was never committed through a selection is dropped.
	''' </summary>
	Private Sub DataValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataValute.Enter
		DataValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_valuta)
		DataValute.Select(0, Len(DataValute.Text))
	End Sub

	Private Sub DataValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataValute.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' The text is refreshed only when IsNt does not flag C_valuta, but focus moves to
			' Button2CCG either way.
			If Not IsNt(C_valuta) Then
				DataValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_valuta)
				On Error Resume Next
			End If
			Button2CCG.Focus()
		End If
	End Sub

	Private Sub DataValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataValute.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Delete clears the currency: C_valuta becomes 0, the text is reloaded from the lookup of
		' id 0, and focus jumps to DataInizio.
		If KeyCode = System.Windows.Forms.Keys.Delete Then
			C_valuta = 0
			DataValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_valuta)
			On Error Resume Next
			DataInizio.Focus()
		End If
	End Sub

	Private Sub DataValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataValute.SelectionChangeCommitted
		' If no item is selected, SelectionChangeCommitted leaves C_valuta unchanged.
		If DataValute.SelectedValue Is Nothing Then Return

		' C_valuta takes the ID value column, and the text takes the selected item's display text,
		' so the Enter and KeyPress lookups match the choice.
		C_valuta = DataValute.SelectedValue
		DataValute.Text = DataValute.GetItemText(DataValute.SelectedItem)
	End Sub

	''' <summary>
	''' Sums importodepositi minus importoprelievi over PartitaDoppia rows that match the current
	''' rrcd1 row on account, currency, group and both sedi, with idprogettorendiconto fixed at
	''' 10000001, dated before DataFine. It returns 0 when DataFine is empty, because Exit Function
	''' leaves the Double default. For example, deposits of 500 and 200 with a withdrawal of 150
	''' give 550.
	''' </summary>
	Private Function F_SaldoDareCCG() As Double
		Dim Saldo As Double = 0

		If IsNt(DataFine.Text) Then Exit Function
		sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
		sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
		sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
		sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
		sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
		sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
		sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
		' Badge is text, so it is quoted with embedded apostrophes doubled. The filter is added
		' only when IsNt does not flag the badge, so otherwise rows with any badge are included.
		If Not IsNt(rrcd1.Fields("Badge").Value) Then
			sql = sql & vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value & "", "'", "''") & "'"
		End If
		' In the same way, the contact filter is applied only when rrcd1 carries an idContatto.
		If Not IsNt(rrcd1.Fields("idContatto").Value) Then
			sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
		End If
		sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
		Dim rrCCG As New ADODB.Recordset
		rrCCG.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' SUM always yields one row, but its value is null when no rows match, so Saldo stays 0.
		If Not rrCCG.EOF Then
			If Not IsNt(rrCCG.Fields("Valore").Value) Then
				Saldo = rrCCG.Fields("Valore").Value
			End If
		End If
		rrCCG.Close()
		F_SaldoDareCCG = Saldo
	End Function

	''' <summary>
	''' Uses the same filters as F_SaldoDareCCG but sums the Eurodepositi and Europrelievi columns.
	''' Keep the two WHERE clauses in step when changing either one.
	''' </summary>
	Private Function F_SaldoAvereCCG() As Double
		Dim Saldo As Double = 0

		If IsNt(DataFine.Text) Then Exit Function
		sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"
		sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
		sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
		sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
		sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
		sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
		sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
		If Not IsNt(rrcd1.Fields("Badge").Value) Then
			sql = sql & vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value & "", "'", "''") & "'"
		End If
		If Not IsNt(rrcd1.Fields("idContatto").Value) Then
			sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
		End If
		sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
		Dim rrCCG As New ADODB.Recordset
		rrCCG.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrCCG.EOF Then
			If Not IsNt(rrCCG.Fields("Valore").Value) Then
				Saldo = rrCCG.Fields("Valore").Value
			End If
		End If
		rrCCG.Close()
		F_SaldoAvereCCG = Saldo
	End Function

	''' <summary>
	''' Reloads the grid from NomeTabellaCCG, restyles it and restores the saved position. The
	''' column indexes used below follow the SELECT order: 0 IdTransazione, 1–4 text, 5 Sel, 6
	''' currency, 7–9 the three saldi, 10 TassoReport, 11–18 ids, 19 Comp, 20 Field, 21 NomeBadge,
	''' 22 Badge.
	''' </summary>
	Private Sub RidimensionaCCG()
		On Error Resume Next
		Dim PosDgvCCG As Integer
		Dim PosStartCCG As Integer
		' The saved positions are copied into locals here and written back after the reload.
		PosDgvCCG = PosDgvCCG1
		PosStartCCG = PosStartCCG1

		sql = "select IdTransazione,"
		sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
		sql = sql & vbCrLf & "  conti.nomeconto ,"
		sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
		sql = sql & vbCrLf & "  TitoloBreve ,"
		' Spunta is cast to bit so the grid builds a checkbox column for Sel.
		sql = sql & vbCrLf & " Cast (( " & NomeTabellaCCG & ".Spunta) as Bit) As Sel ,"
		sql = sql & vbCrLf & "  valute.descrizione ,"
		sql = sql & vbCrLf & "  SaldoValuta , "
		sql = sql & vbCrLf & "  SaldoEuro,"
		sql = sql & vbCrLf & "  SaldoEuroConv,"
		sql = sql & vbCrLf & "  TassoReport,  "
		sql = sql & vbCrLf & NomeTabellaCCG & ".IdProgetto  ,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".idgruppo ,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".IDConto,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".IDContatto ,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".IdValuta,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".idprogettorendiconto ,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".IdSedeCompetenza,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".IdSedeAmm,"
		sql = sql & vbCrLf & " E.città as Comp,"
		sql = sql & vbCrLf & " EE.città as Field,"
		sql = sql & vbCrLf & " C.NomeSocietà as NomeBadge,"
		sql = sql & vbCrLf & NomeTabellaCCG & ".badge  as Badge"
		sql = sql & vbCrLf & " from "
		sql = sql & vbCrLf & NomeTabellaCCG
		sql = sql & vbCrLf & "  inner join conti on  " & NomeTabellaCCG & ".idconto = conti.idconto"
		sql = sql & vbCrLf & "  left join contatti on " & NomeTabellaCCG & ".idcontatto = contatti.idcontatto"
		' This second contatti join, matched by badge, supplies NomeBadge. The inner joins drop
		' rows whose ids have no match in the lookup tables, while the left joins keep rows with
		' no contact or badge.
		sql = sql & vbCrLf & "  left join contatti C on " & NomeTabellaCCG & ".Badge = C.Badge"
		sql = sql & vbCrLf & "  inner join gruppicoge on " & NomeTabellaCCG & ".idgruppo = gruppicoge.idgruppo"
		sql = sql & vbCrLf & "  inner join valute on " & NomeTabellaCCG & ".idValuta = valute.id"
		sql = sql & vbCrLf & "  inner join Elencosedi E on " & NomeTabellaCCG & ".idsedecompetenza = E.idsede"
		sql = sql & vbCrLf & "  inner join Elencosedi EE on " & NomeTabellaCCG & ".idsedeAmm = EE.idsede"
		sql = sql & vbCrLf & "  inner join Progetti PR on " & NomeTabellaCCG & ".idprogettorendiconto = PR.id"
		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
		sql = sql & vbCrLf & "  conti.nomeconto ,"
		sql = sql & vbCrLf & "  contatti.NomeSocietà , "
		sql = sql & vbCrLf & " C.NomeSocietà ,"
		sql = sql & vbCrLf & "  TitoloBreve"

		Apri_Cs()
		Dim DataTabellaC2 As New DataTable
		' Execute query.
		CommandCCG = cs.CreateCommand
		CommandCCG.CommandText = sql
		' The query text is kept in StringaExportDataGridCCG for reuse by export.
		StringaExportDataGridCCG = CommandCCG.CommandText
		DataTabellaC2.Clear()
		DataTabellaC2.Load(CommandCCG.ExecuteReader)
		CommandCCG.Dispose()
		DataGridCCG.InitializeLifetimeService()
		Dim BindingSourceC2 As New BindingSource(DataTabellaC2, Nothing)
		DataGridCCG.ReadOnly = False
		DataGridCCG.DataSource = BindingSourceC2
		If Not DataGridCCG.DataSource Is Nothing Then
			For Each column As DataGridViewColumn In DataGridCCG.Columns
				' Each header is wrapped in an auto-filter header cell, and every column uses a
				' 12.2-pixel font.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
			Next
		End If
		DataGridCCG.RowTemplate.Height = 18
		Cs_close(cs, CommandCCG)

		With DataGridCCG
			' Every column starts light yellow, and the user-editable columns 5 and 7–9 are then
			' set to cyan.
			For i = 0 To .Columns.Count - 1
				.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
			Next
			For i = 0 To 4
				.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
			Next
			For i = 5 To 5
				.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			Next
			For i = 6 To 6
				.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
			Next
			.Columns(5).DefaultCellStyle.BackColor = Color.LightCyan
			.Columns(7).DefaultCellStyle.BackColor = Color.LightCyan
			.Columns(8).DefaultCellStyle.BackColor = Color.LightCyan
			.Columns(9).DefaultCellStyle.BackColor = Color.LightCyan

		End With
		DataGridCCG.ReadOnly = False
		On Error Resume Next
		On Error Resume Next
		' Only Sel (5) and the three saldo columns (7–9) stay editable; column 6 and columns 0–4
		' and 10 onward are read-only.
		For i = 0 To 4
			DataGridCCG.Columns(i).ReadOnly = True
		Next
		For i = 5 To 5
			DataGridCCG.Columns(i).ReadOnly = False
		Next
		For i = 6 To 6
			DataGridCCG.Columns(i).ReadOnly = True
		Next
		For i = 7 To 9
			DataGridCCG.Columns(i).ReadOnly = False
		Next
		For i = 10 To DataGridCCG.Columns.Count - 1
			DataGridCCG.Columns(i).ReadOnly = True
		Next

		' Hides IdTransazione and the id columns 11–18, which are kept in the row for their
		' values, and sizes the visible ones.
		DataGridCCG.Columns(0).Visible = False
		DataGridCCG.Columns(1).Width = 90
		DataGridCCG.Columns(2).Width = 180
		DataGridCCG.Columns(3).Width = 180
		DataGridCCG.Columns(4).Width = 150
		DataGridCCG.Columns(5).Width = 50
		DataGridCCG.Columns(6).Width = 70
		DataGridCCG.Columns(7).Width = 90
		DataGridCCG.Columns(8).Width = 90
		DataGridCCG.Columns(9).Width = 90
		DataGridCCG.Columns(10).Width = 90
		DataGridCCG.Columns(11).Visible = False
		DataGridCCG.Columns(12).Visible = False
		DataGridCCG.Columns(13).Visible = False
		DataGridCCG.Columns(14).Visible = False
		DataGridCCG.Columns(15).Visible = False
		DataGridCCG.Columns(16).Visible = False
		DataGridCCG.Columns(17).Visible = False
		DataGridCCG.Columns(18).Visible = False
		DataGridCCG.Columns(19).Width = 90
		DataGridCCG.Columns(20).Width = 90
		DataGridCCG.Columns(21).Width = 290
		DataGridCCG.Columns("SaldoValuta").ReadOnly = False
		DataGridCCG.Columns("SaldoValuta").DefaultCellStyle.Format = "#,##0.00"
		DataGridCCG.Columns("SaldoValuta").Width = 100
		DataGridCCG.Columns("SaldoValuta").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGridCCG.Columns("SaldoValuta").DefaultCellStyle.BackColor = Color.LightCyan
		DataGridCCG.Columns("SaldoEuro").DefaultCellStyle.Format = "#,##0.00"
		DataGridCCG.Columns("SaldoEuro").Width = 100
		DataGridCCG.Columns("SaldoEuro").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGridCCG.Columns("SaldoEuroConv").DefaultCellStyle.Format = "#,##0.00"
		DataGridCCG.Columns("SaldoEuroConv").Width = 100
		DataGridCCG.Columns("SaldoEuroConv").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGridCCG.Columns("TassoReport").DefaultCellStyle.Format = "#,##0.0000"
		DataGridCCG.Columns("TassoReport").Width = 100
		DataGridCCG.Columns("TassoReport").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

		DataGridCCG.Columns("Sel").ReadOnly = False
		DataGridCCG.Columns("Sel").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		DataGridCCG.Columns("Sel").DefaultCellStyle.BackColor = Color.LightCyan
		' Because errors resume at the next line, a grid with no rows or a saved index out of
		' range skips the failing selection lines instead of stopping the method.
		On Error Resume Next
		DataGridCCG.Rows(0).Selected = False
		PosDgvCCG1 = PosDgvCCG
		PosStartCCG1 = PosStartCCG
		' Scrolls so that row PosStartCCG1 is the first one shown, clears the default selections,
		' then selects row PosDgvCCG1.
		If Not IsNt(PosDgvCCG1) Then
			DataGridCCG.FirstDisplayedScrollingRowIndex = PosStartCCG1
			DataGridCCG.Rows(DataGridCCG.FirstDisplayedScrollingRowIndex).Selected = False
			DataGridCCG.Rows(0).Selected = False
			DataGridCCG.Rows(PosDgvCCG1).Selected = True
		End If

	End Sub

	''' <summary>
	''' Does nothing while Errore is set. Otherwise it resets the project to 0 with "Seleziona"
	''' shown, sets N_rigaCCG to 0, deletes every row of the work table so a later RidimensionaCCG
	''' shows an empty grid, and puts focus on the project selector.
	''' </summary>
	Private Sub Prepara_inserimento()
		If Errore Then Exit Sub
		C_Progetto = 0
		DcProgettoL.Text = "Seleziona"
		N_rigaCCG = 0
		EseguiSqlComm("delete from " & NomeTabellaCCG)
		On Error Resume Next
		DcProgettoL.Focus()
	End Sub

End Class
