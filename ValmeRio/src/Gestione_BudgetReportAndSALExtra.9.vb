' Builds the Excel export of a project's budget report and a grid for browsing the project's
' positive-deposit entries in the partitadoppiaextra ledger, filtered by account, site,
' transaction number range and report dates. The handlers share module-level state rather than
' passing arguments: C_conto, C_sede, Id_Progetto, N_revisione, the sql string and the counter i.
' Picking an account in DCBItem sets C_conto. The date boxes are prefilled from DataInizio and
' DataFine. The site list shows only sites that have ledger rows for the project, and for the
' account when one is set. Committing a site runs CaricaNumero and then Ridimensiona, which
' rebuilds DataGridCovers; double-clicking a row stores that entry's number and site for Command1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents DCSede As System.Windows.Forms.ComboBox
	Public WithEvents TextBox1 As System.Windows.Forms.TextBox
	Public WithEvents TextBox2 As System.Windows.Forms.TextBox
	Public WithEvents DataFinCover As System.Windows.Forms.TextBox
	Public WithEvents DataInCover As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents DataGridCovers As System.Windows.Forms.DataGridView
	''' <summary>
	''' Validates before any Excel work: missing interim, dates, project or column count shows
	''' S_NonCompleto and returns focus to DCInterim. It then opens a template, fills it through
	''' EsportaStTemplateAssets and saves it with Salva.
	''' </summary>
	Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
		If IsNt(DCInterim.Text) Then Exit Sub
		If IsNt(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		' The Or operators evaluate all three checks, so one missing value is enough to stop the
		' export.
		If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Or IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DCInterim.Focus()
			Exit Sub
		End If
		' Colonne is only checked for emptiness here; its text is converted with both CInt and
		' CShort in the export call below.
		If IsNt(Colonne.Text) Then
			MsgBox(S_NonCompleto)
			DCInterim.Focus()
			Exit Sub
		End If
		ControllaInterim()
		' Sets the shared ledger name to the same table that Ridimensiona queries for the grid.
		NomeContabilità = "partitadoppiaextra"
		If IsNt(DataFine.Text) Then Exit Sub
		If IsNt(DataInizio.Text) Then Exit Sub
		If Not IsDate(DataFine.Text) Then Exit Sub
		If Not IsDate(DataInizio.Text) Then Exit Sub
		If IsNt(Id_Progetto) Then Exit Sub
		Nome_tabella = NomeTabellaBudget
		
		' An empty revision becomes 0. The round trip through Revisions.Text shows the number on
		' the form and reads it back as Integer, so 3 is shown as "3" and stays 3.
		If IsNt(N_revisione) Then N_revisione = 0
		Revisions.Text = CStr(N_revisione)
		N_revisione = CInt(Revisions.Text)
		If Not V_vellalor Then
			' V_vellalor selects which Excel template the export fills.
			GetExcel(NomeFolderTemp & "\NewStdTemplate2022.xlsx")
		Else
			GetExcel(NomeFolderTemp & "\NewStdTemplate2018.xlsx")
		End If
		' The report start and end dates are passed twice, once for each date range the export
		' takes. The column count is passed once as Integer and once as Short. DataRep and
		' DateArray come from shared state, with DateArray filled by Carica_inizio.
		EsportaStTemplateAssets(CInt(Colonne.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CDate(DataInizio.Text), CDate(DataFine.Text), CShort(Colonne.Text), N_revisione, DCValute.Text, Nome_tabella, DataRep, DateArray)
		MyXl.Application.Visible = False
		' The output name joins Nome, numero, a fixed label and the project's short title read
		' from progetti.titolobreve by id.
		NomeFile = Nome & numero & "Report_Assets_" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
		Salva()
	End Sub
	''' <summary>
	''' Loads the project's report dates into DateArray for later use by the export.
	''' </summary>
	Private Sub Carica_inizio()
		Dim DataReport As Date
		
		' The end-date text only gates this routine; the queries themselves filter by Id_Progetto
		' alone.
		If IsNt(DataFine.Text) Then Exit Sub
		If Not IsDate(DataFine.Text) Then Exit Sub
		
		' Grouping by kind and date yields each distinct pair once, ordered by kind and then by
		' date.
		TblOutput = "Select "
		TblOutput = TblOutput & "  DateReport.IdData, "
		TblOutput = TblOutput & "  DateReport.KindOfReport "
		TblOutput = TblOutput & "  FROM DateReport where datereport.id = " & Id_Progetto
		TblOutput = TblOutput & "  group BY  "
		TblOutput = TblOutput & "  DateReport.KindOfReport, "
		TblOutput = TblOutput & "  DateReport.IdData "
		TblOutput = TblOutput & "  ORDER BY  "
		TblOutput = TblOutput & "  DateReport.KindOfReport, "
		TblOutput = TblOutput & "  DateReport.IdData "
		rrcd0.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' Report dates fill DateArray from index 0 upward, so they stay clear of the project dates
		' in slots 17 to 19 only while there are at most 17 rows.
		i = 0
		Do While Not rrcd0.EOF
			DateArray(i) = rrcd0.Fields("iddata").Value
			i += 1
			rrcd0.MoveNext()
		Loop 
		rrcd0.Close()
		
		TblInput = "select * from progetti where id = " & Id_Progetto
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' Slots 17, 18 and 19 hold the project's start, end and extension dates, read from the
		' project's row.
		DateArray(17) = rrcd0.Fields("iddatestart").Value
		DateArray(18) = rrcd0.Fields("iddateend").Value
		DateArray(19) = rrcd0.Fields("IdDateProroga").Value
		rrcd0.Close()
		DataReport = DateArray(19)
		Exit Sub
		
		sql = "Select  iddata, periodo from datereport"
		sql = sql & VB.Chr(13) & VB.Chr(10) & "  where "
		sql = sql & VB.Chr(13) & VB.Chr(10) & "  id = " & Id_Progetto
		sql = sql & VB.Chr(13) & VB.Chr(10) & "  And KindOfReport = 'Revision'"
		sql = sql & VB.Chr(13) & VB.Chr(10) & "  And IdData <" & MinoreStringaData(DataReport)
		sql = sql & VB.Chr(13) & VB.Chr(10) & "  group BY iddata, periodo"
		sql = sql & VB.Chr(13) & VB.Chr(10) & "  order BY IdData desc ,periodo"
		
		On Error GoTo Lsegnalibro
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd1.EOF Then
			N_revisione = 0
			Revisions.Text = CStr(N_revisione)
			GoTo Lend
		End If
		
		rrcd1.MoveLast()
		N_revisione = rrcd1.Fields("periodo").Value
		
		Revisions.Text = CStr(N_revisione)
Lend: 
		rrcd1.Close()
		
		Do
			If IsNt(N_revisione) Then GoTo Lfine
			sql = "Select sum(budgetrevised" & N_revisione & ") as budget from " & NomeTabellaBudget
			rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rrcd1.EOF Then
				If IsNt(rrcd1.Fields("Budget").Value) Then
					N_revisione -= 1
					rrcd1.Close()
				Else
					Exit Do
				End If
			Else
				Exit Do
			End If
		Loop 
		rrcd1.Close()
Lfine: 
		Revisions.Text = CStr(N_revisione)
		Exit Sub
Lsegnalibro: 
		Resume Next
	End Sub
	''' <summary>
	''' Delete without Shift clears the selected account by setting C_conto to 0, which drops the
	''' account filter used by the site list and the grid.
	''' </summary>
	Private Sub DCBitem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier flags sit above the 16-bit key code, so dividing by &H10000 leaves Shift as bit
		' 1. For example, Shift+Delete gives &H1002E \ &H10000 = 1 and the handler exits.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Delete
				If Shift And 1 Then Exit Sub
				C_conto = 0
		End Select
	End Sub
	''' <summary>
	''' Rebuilds the site list on each entry so it reflects the current project and account.
	''' Grouping by IdSede and city lists each site once, sorted by city.
	''' </summary>
	Private Sub DCSede_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.Enter
		sql = "SELECT P.IdSede, Città "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " From ElencoSedi ES inner join partitadoppiaextra P on Es.idsede = P.idsede"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " where P.idprogettorendiconto =" & Id_Progetto
		If Not IsNt(C_conto) Then
			sql = sql & VB.Chr(13) & VB.Chr(10) & " And "
			sql = sql & VB.Chr(13) & VB.Chr(10) & "  P.idconto =" & C_conto
		End If
		sql = sql & VB.Chr(13) & VB.Chr(10) & " Group By P.IdSede, Città ORDER BY Città"
		CaricaCB(DCSede, sql, "Città", "idSede")
		' Errors in the lookup of the current site's city are ignored, so the combo can open with
		' no text. Selecting the whole text lets typing replace it.
		On Error Resume Next
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_sede)
		With DCSede
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Stores the chosen site id and shows its display text. It then proposes the next transaction
	''' number and rebuilds the grid before enabling the grid and Command1.
	''' </summary>
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted
		If DCSede.SelectedValue Is Nothing Then
			Exit Sub
		End If
		C_sede = DCSede.SelectedValue
		DCSede.Text = CStr(DCSede.GetItemText(DCSede.SelectedItem))
		If IsNt(C_sede) Then Exit Sub
		CaricaNumero()
		Ridimensiona()
		DataInCover.Focus()
		DataGrid1.Enabled = True
		Command1.Enabled = True
		DataInCover.Focus()
	End Sub
	''' <summary>
	''' On Enter or Tab, a missing account sends focus back to the account combo and a missing site
	''' keeps focus here. Otherwise it does the same loading as committing a site, and also resets
	''' the cursor.
	''' </summary>
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNt(C_conto) Then
				DCBItem.Focus()
			Else
				If IsNt(C_sede) Then
					DCSede.Focus()
				Else
					If IsNt(C_sede) Then Exit Sub
					CaricaNumero()
					Ridimensiona()
					Me.Cursor = System.Windows.Forms.Cursors.Default
					DataGrid1.Enabled = True
					Command1.Enabled = True
					DataInCover.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBItem.SelectionChangeCommitted
		If DCBItem.SelectedValue Is Nothing Then
			Exit Sub
		End If
		' Stores the chosen account id, then replaces the display with the account name and report
		' code joined by a space. For example, "Travel" and "B1" would show as "Travel B1".
		C_conto = DCBItem.SelectedValue
		DCBItem.Text = CStr(DCBItem.GetItemText(DCBItem.SelectedItem))
		If IsNt(C_conto) = False Then
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto)
			DataInCover.Focus()
		End If
	End Sub
	''' <summary>
	''' Reloads the account lines for the project through CaricaCBBLines on every entry. A DBNull
	''' account becomes 0 before its text is looked up.
	''' </summary>
	Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		Call CaricaCBBLines(DCBItem, Id_Progetto, False, False)
		If IsDBNull(C_conto) Then C_conto = 0
		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto)
		With DCBItem
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter moves on to the cover start date only once an account has been chosen.
	''' </summary>
	Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			If Not IsNt(C_conto) Then
				DataInCover.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' When the start box is empty, both cover dates are prefilled from the report period. An end
	''' date typed earlier is overwritten only in this case.
	''' </summary>
	Private Sub DataInCover_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInCover.Enter
		If IsNt(DataInCover.Text) Then
			DataInCover.Text = DataInizio.Text
			DataFinCover.Text = DataFine.Text
		End If
		With DataInCover
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' On Enter or Tab, FormatData normalises the typed text in Val_Data and flags success in
	''' Risultato_Data. Only a successful result replaces the box text, and focus then moves to the
	''' end date.
	''' </summary>
	Private Sub DataInCover_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInCover.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Or KeyAscii = 9 Then
			DataFinCover.Enabled = True
			Val_Data = DataInCover.Text
			FormatData(Val_Data, Risultato_Data)
			If Risultato_Data Then
				DataInCover.Text = Val_Data
			End If
			DataFinCover.Focus()
		End If
		' The key is written back unchanged, and a zero code marks the keystroke as handled.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub DataFinCover_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles DataFinCover.Enter
		If IsNt(DataFinCover.Text) Then
			DataFinCover.Text = DataFine.Text
		End If
		With DataFinCover
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' After the end date is formatted, focus goes to the site combo and the grid is rebuilt with
	''' the new date range.
	''' </summary>
	Private Sub DataFinCover_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFinCover.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(DataFinCover.Text) Then
				Val_Data = DataFinCover.Text
				FormatData(Val_Data, Risultato_Data)
				If Risultato_Data Then
					DataFinCover.Text = Val_Data
				End If
			End If
			DCSede.Focus()
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub TextBox1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox1.Enter
		On Error Resume Next
		With TextBox1
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' TextBox1 holds the lower transaction number. Enter or Tab rebuilds the grid before moving to
	''' the upper bound.
	''' </summary>
	Private Sub TextBox1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Ridimensiona()
			TextBox2.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub SpesoItalia_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SpesoItalia.TextChanged
	End Sub
	Private Sub TextBox2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox2.Enter
		On Error Resume Next
		With TextBox2
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' TextBox2 holds the upper transaction number; Enter or Tab rebuilds the grid with the range.
	''' </summary>
	Private Sub TextBox2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Copies the current row's transaction number and site into the shared N_transizione and
	''' C_sede. If there is no current row, error skipping leaves both values unchanged.
	''' </summary>
	Private Sub DataGridCovers_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DataGridCovers.DoubleClick
		Dim IndiceRiga As Integer
		If DataGridCovers Is Nothing Then Exit Sub
		On Error Resume Next
		IndiceRiga = DataGridCovers.FirstDisplayedScrollingRowIndex
		IndiceRiga = DataGridCovers.CurrentRow.Index
		
		N_transizione = DataGridCovers.Rows(DataGridCovers.CurrentRow.Index).Cells("numerotransazione").Value
		C_sede = DataGridCovers.Rows(DataGridCovers.CurrentRow.Index).Cells("idsede").Value
		Command1.Focus()
	End Sub
	
	''' <summary>
	''' Needs both a site and an account. It reads the stored transaction number for the project and
	''' site from CoverList and proposes the next one, so a stored 41 puts "42" in TextBox1.
	''' </summary>
	Private Sub CaricaNumero()
		If IsNt(C_sede) Then Exit Sub
		If IsNt(C_conto) Then Exit Sub
		i = 0
		' The key-column argument carries the project condition, and the site id completes it.
		' When the lookup is empty, TextBox1 keeps its current text.
		If Not IsNt(CaricaValore("CoverList", "numerotransazione", " idprogetto =" & Id_Progetto & " and idsede", C_sede)) Then
			' CShort limits the stored number to the Short range.
			i = CShort(CaricaValore("CoverList", "numerotransazione", " idprogetto =" & Id_Progetto & " and idsede", C_sede))
			TextBox1.Text = CStr(i + 1)
		End If
	End Sub
	''' <summary>
	''' Rebuilds DataGridCovers from the filters on the form.
	''' </summary>
	Private Sub Ridimensiona()
		' Questa procedura carica le transazioni correispondenti a ciscuna riga di bdg
		
		On Error Resume Next
		NomeTabella = "partitadoppiaextra"
		sql = "SELECT "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.NumeroTransazione, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.DataTransazione, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.DataReport, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.Description as description, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idTransazione, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idsede as idSede, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idprogetto, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.Ref_nr, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idGruppo, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.numerofatturaacquisto, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " conti.ContoReport,"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " conti.Descrizione, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " valute.Descrizione AS Valuta,"
		' Amounts are net figures, deposits minus withdrawals, in both the original currency and
		' euro.
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.ImportoDepositi -  partitadoppiaextra.ImportoPrelievi AS Amount,"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.EuroDepositi -  partitadoppiaextra.EuroPrelievi AS AmountEuro, "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " progetti.TitoloBreve,"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " contatti.NomeSocietà AS Fornitore"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " From "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra INNER JOIN"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " conti ON  partitadoppiaextra.IDConto = conti.IdConto "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " left JOIN"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " valute ON  partitadoppiaextra.IdValuta = valute.Id "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " INNER JOIN"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " progetti ON  partitadoppiaextra.idprogettorendiconto = progetti.ID "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " LEFT OUTER JOIN"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " contatti ON  partitadoppiaextra.IDContatto = contatti.IdContatto"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " Where ("
		
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idprogettorendiconto = " & Id_Progetto
		' With only a lower number, rows strictly above it are kept. With both numbers, the range
		' is inclusive. With only an upper number, no number filter applies. Val reads leading
		' digits, so "42abc" counts as 42.
		If IsNt(TextBox2.Text) And Not IsNt(TextBox1.Text) Then
			sql = sql & VB.Chr(13) & VB.Chr(10) & " AND "
			sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.NumeroTransazione > " & CLng(Val(TextBox1.Text))
		ElseIf Not IsNt(TextBox2.Text) And Not IsNt(TextBox1.Text) Then 
			sql = sql & VB.Chr(13) & VB.Chr(10) & " AND "
			sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.NumeroTransazione between " & CLng(Val(TextBox1.Text)) & " and " & CLng(Val(TextBox2.Text))
		End If
		If Not IsNt((C_sede)) Then
			sql = sql & VB.Chr(13) & VB.Chr(10) & " AND "
			sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idsede = " & C_sede
		End If
		If Not IsNt((C_conto)) Then
			sql = sql & VB.Chr(13) & VB.Chr(10) & " AND "
			sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.idconto = " & C_conto
		End If
		' Dates filter only when both boxes are filled. An invalid date shows S_WrongDate and
		' exits before the grid is touched, so the previous rows stay.
		If Not IsNt(DataInCover.Text) And Not IsNt(DataFinCover.Text) Then
			If Not IsDate(DataInCover.Text) Or Not IsDate(DataFinCover.Text) Then
				MsgBox(S_WrongDate)
				Exit Sub
			End If
			sql = sql & VB.Chr(13) & VB.Chr(10) & " AND "
			sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.Datareport between  " & StringaData(CDate(DataInCover.Text)) & " and " & StringaData(CDate(DataFinCover.Text))
		End If
		' Only rows with positive euro deposits are listed, whatever the other filters are.
		sql = sql & VB.Chr(13) & VB.Chr(10) & " AND "
		sql = sql & VB.Chr(13) & VB.Chr(10) & " partitadoppiaextra.eurodepositi >0"
		
		sql = sql & VB.Chr(13) & VB.Chr(10) & " )"
		sql = sql & VB.Chr(13) & VB.Chr(10) & " ORDER BY NumeroTransazione, DataTransazione"
		' Apri_Cs opens the connection cs used by the command below. Cs_close later releases both
		' the connection and the command.
		Call Apri_Cs()
		' stabilisco la destinazione del Command...
		Dim LocalDataTable As New DataTable()
		Dim LocalBindingSource As BindingSource
		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		' The final query text is kept in the shared StringaExportDataGrid1.
		StringaExportDataGrid1 = Command01.CommandText
		LocalDataTable.Clear()
		LocalDataTable.Load(Command01.ExecuteReader)
		Command01.Dispose()
		DataGridCovers.InitializeLifetimeService()
		' Binding a new DataTable replaces the grid's columns. Each header is then swapped for an
		' auto-filter header cell and the cell font is set.
		LocalBindingSource = New System.Windows.Forms.BindingSource(LocalDataTable, Nothing)
		DataGridCovers.ReadOnly = False
		DataGridCovers.DataSource = LocalBindingSource
		If Not DataGridCovers.DataSource Is Nothing Then
			For Each column As DataGridViewColumn In DataGridCovers.Columns
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				With column.DefaultCellStyle
					.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
				End With
			Next
		End If
		Me.DataGridCovers.RowTemplate.Height = 19
		Call Cs_close(cs, Command01)
		DataGridCovers.ReadOnly = True
		
		'Note: tutte queste istruzioni sono rese inutili dal rebinding perché la struttura della griglia è ridefinita ab imis
		'e si perdono settaggi precedenti compresi quelli inseriti a master.
		'Lascio le righe di codice inserite poiché se per caso qualche progetto le reinserisce ricordarsi che visibilità range e header devono
		'essere attribuite ad oggetto Griglia (cioè usando la notazione -DataGrid.Columns["nome campo"].Visibile=True- non sulle -Column- del
		'Binding source.
		
		On Error Resume Next
		' Column indexes follow the SELECT order, so only the first four, number, dates and
		' description, stay visible. Every column from index 4 on is hidden, and reordering the
		' SELECT changes what is shown.
		For i = 0 To DataGridCovers.Columns.Count - 1
			DataGridCovers.Columns.Item(i).ReadOnly = True
		Next 
		DataGridCovers.Columns.Item(0).HeaderText = "N.Registrazione"
		DataGridCovers.Columns.Item(0).Width = 70
		DataGridCovers.Columns.Item(1).HeaderText = "Data Reg."
		DataGridCovers.Columns.Item(1).Width = 75
		DataGridCovers.Columns.Item(2).HeaderText = "Data Rep."
		DataGridCovers.Columns.Item(2).Width = 75
		DataGridCovers.Columns.Item(3).HeaderText = "Descrizione movimento"
		DataGridCovers.Columns.Item(3).Width = 300
		DataGridCovers.Columns.Item(4).Visible = False
		DataGridCovers.Columns.Item(4).HeaderText = "Sede"
		DataGridCovers.Columns.Item(5).Visible = False
		DataGridCovers.Columns.Item(5).HeaderText = "Nr.Booking"
		DataGridCovers.Columns.Item(6).Visible = False
		DataGridCovers.Columns.Item(6).HeaderText = "Tipo"
		DataGridCovers.Columns.Item(7).Visible = False
		DataGridCovers.Columns.Item(7).HeaderText = "S.Iva"
		DataGridCovers.Columns.Item(8).Visible = False
		For i = 9 To DataGridCovers.Columns.Count - 1
			DataGridCovers.Columns.Item(i).Visible = False
		Next 
		
		On Error Resume Next
		DataGrid1.Rows.Item(0).Selected = False
		' Restores the scroll position and selected row from the shared PosStart1 and PosDgv1.
		' Errors from indexes beyond the new row count are ignored.
		If Not IsNt(PosDgv1) Then
			DataGridCovers.FirstDisplayedScrollingRowIndex = PosStart1
			DataGridCovers.Rows.Item(DataGridCovers.FirstDisplayedScrollingRowIndex).Selected = False
			DataGridCovers.Rows.Item(0).Selected = False
			DataGridCovers.Rows.Item(PosDgv1).Selected = True
		End If
		
	End Sub
End Class
