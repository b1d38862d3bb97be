' Converts open-year bookkeeping rows (Partitadoppia rows dated after Id_DataBilancio, optionally
' limited to the branch in C_Sede) and lists postings that no rate range covers. Shown seeds the
' start date and the branch list. Leaving DCSede or pressing Command2 runs ElaboraDate, which
' refreshes the date labels and Fine, calls the rate-loading routines and rebuilds both grids.
' Command1 widens the period to every date in the data, prunes the rate tables, then converts and
' checks in a fixed order. The grids lead to rate or project forms through shared globals such as
' Id_Progetto and Id_Valuta, and Command24 exports both grids to Excel.
Imports System.Data.SqlClient

Imports Excel = Microsoft.Office.Interop.Excel
Imports ADODB

Imports System.Windows.Forms.DataGridView
Imports System.Drawing

Friend Class CambiApplicaEsercizioAperto
	''' <summary>
	''' C_Sede holds the IdSede picked in DCSede. Every Partitadoppia query in this class adds an
	''' IdSedeCompetenza filter unless IsNt(C_Sede) holds, so this one field scopes the whole form.
	''' </summary>
	Dim C_cambio, C_Valuta, C_Sede As Double
    ''' <summary>
    ''' Command serves the DataGridMiss queries and Command01 the DataGridMissR ones. Each is
    ''' replaced by a new command created from cs before use and disposed once its reader has been
    ''' loaded.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand = New SqlCommand
    Dim Command01 As SqlClient.SqlCommand = New SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Each grid builder copies its SQL text here, so it always holds the query of whichever grid
    ''' was built last.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' PosStart1 and PosDgv1 record the first visible row and the current row of the grid last
    ''' double-clicked or keyed. The grid builders read them to scroll back and reselect after a
    ''' rebuild, and both grids share them.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    Dim ImportoConVirgola As String
    Dim TempNum As Integer
	Dim tempIdSede As Integer
	Dim europrelievi, eurodepositi As Double
	''' <summary>
	''' Set to the current row index when a detailed report row is double-clicked.
	''' </summary>
	Dim C_Rig As Double
	Dim C_Dividi As Boolean
	Dim valida As Boolean
	''' <summary>
	''' InizioPeriodo can only be lowered by the Activated handler and Command1, down to the
	''' earliest date in the data. FinePeriodo takes the Fine text in ElaboraDate.
	''' </summary>
	Dim InizioPeriodo, FinePeriodo As Date
	''' <summary>
	''' Val_Data carries a date text into Formatta_data and back; valida is read right after each
	''' call to learn whether the text was accepted. NomeFile is the base name Salva hands to
	''' SalvaXls.
	''' </summary>
	Dim Val_Data, NomeFile As String
	Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Runs every time the form becomes active, including when it comes back after a rate or
    ''' project form opened from a grid hid it. It clears Id_Progetto and Id_Valuta so no earlier
    ''' selection carries over. It then reads the six min/max dates of the open-year rows, lowers
    ''' InizioPeriodo when one of the minima is earlier, and refreshes the six date labels.
    ''' </summary>
    Private Sub CambiApplicaEsercizioAperto_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Id_Progetto = 0
		Id_Valuta = 0
		sql = "SELECT "
		sql += vbCrLf & " Min(dataTransazione) as MinDataBil"
		sql += vbCrLf & ", Min(dataReport) AS MinDataReport"
		sql += vbCrLf & ", Min(DataFattura) as MinDataDoc"
		sql += vbCrLf & ",Max(dataTransazione) as DataBil"
		sql += vbCrLf & ", Max(dataReport) AS DataReport"
		sql += vbCrLf & ", Max(DataFattura) as DataDoc "
		sql += vbCrLf & "FROM Partitadoppia"
		sql += vbCrLf & "WHERE DataTransazione > " & StringaData(Id_DataBilancio)
		' The branch filter is added only when IsNt(C_Sede) is false; otherwise the dates span
		' every branch.
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		With rrcd1
			' rrcd1 is shared by several methods. Each opens it and closes it before leaving its
			' With block, because an ADODB recordset that is still open refuses a second Open.
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Dim y, k As Date
			' Each minimum is compared with InizioPeriodo in turn, so the start ends at the
			' smallest of its prior value and the earliest transaction, report and document dates;
			' it is never raised here.
			y = .Fields("MinDataBil").Value
			If y < InizioPeriodo Then
				InizioPeriodo = y
			End If
			y = .Fields("MinDataReport").Value
			If y < InizioPeriodo Then
				InizioPeriodo = y
			End If
			y = .Fields("MinDataDoc").Value
			If y < InizioPeriodo Then
				InizioPeriodo = y
			End If
			y = .Fields("DataBil").Value
			If y > k Then
				k = y
			End If
			y = .Fields("DataReport").Value
			If y > k Then
				k = y
			End If
			y = .Fields("DataDoc").Value
			If y > k Then
				k = y
			End If
			' The labels show the document range and the report range; MinDate and LastDate repeat
			' the report range, not the transaction dates.
			MinDocDate.Text = .Fields("MinDataDoc").Value
			LastDocDate.Text = .Fields("DataDoc").Value
			MinReportDate.Text = .Fields("MinDataReport").Value
			LastReportDate.Text = .Fields("DataReport").Value
			MinDate.Text = .Fields("MinDataReport").Value
			LastDate.Text = .Fields("DataReport").Value
			.Close()
		End With
	End Sub

	Private Sub CambiApplicaEsercizioAperto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Only the captions are set here, and On Error Resume Next lets the form finish loading
		' even if setting a caption fails.
		On Error Resume Next
		TraduciFormCambiApplicaEsercizioAperto()
		On Error Resume Next
	End Sub
	''' <summary>
	''' Fills DCSede with the branches that have at least one Partitadoppia row after
	''' Id_DataBilancio. The inner join drops branches without such rows, and GROUP BY collapses the
	''' matching rows to one entry per IdSede and città, sorted by città. Afterwards the box shows
	''' the city of the current C_Sede.
	''' </summary>
	Private Sub CaricaDcSedi()
		' A C_Sede for which IsNt holds is set to 0 before CaricaValore looks up its city.
		If IsNt(C_Sede) Then
			C_Sede = 0
		End If

		sql = "SELECT  "
		sql = sql & vbCrLf & " E.Idsede "
		sql = sql & vbCrLf & " ,E.città "
		sql = sql & vbCrLf & " From elencosedi E"
		sql = sql & vbCrLf & "  INNER JOIN PartitaDoppia P on P.IdSedeCompetenza = E.IdSede"
		sql = sql & vbCrLf & "  WHERE DataTransazione >" & StringaData(Id_DataBilancio)
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " E.Idsede "
		sql = sql & vbCrLf & " ,E.città "
		sql = sql & vbCrLf & " ORDER BY città"
		CaricaCB3(DCSede, sql, "città", "idsede")
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
	End Sub
	''' <summary>
	''' Recomputes everything that depends on the period and branch: the date labels, the end date
	''' in Fine, the rate tables through the Ripara and Carica calls, and finally both grids. On
	''' Error Resume Next lets it go on past any failing statement. One such failure is a Null
	''' aggregate when no row matches, because Null cannot be assigned to a Date.
	''' </summary>
	Private Sub ElaboraDate()
		On Error Resume Next

		sql = "SELECT "
		sql += vbCrLf & " Min(dataTransazione) as MinDataBil"
		sql += vbCrLf & ", Min(dataReport) AS MinDataReport"
		sql += vbCrLf & ", Min(DataFattura) as MinDataDoc"
		sql += vbCrLf & ",Max(dataTransazione) as DataBil"
		sql += vbCrLf & ", Max(dataReport) AS DataReport"
		sql += vbCrLf & ", Max(DataFattura) as DataDoc "
		sql += vbCrLf & "FROM Partitadoppia"
		sql += vbCrLf & "WHERE DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			MinDocDate.Text = .Fields("MinDataDoc").Value
			LastDocDate.Text = .Fields("DataDoc").Value
			MinReportDate.Text = .Fields("MinDataReport").Value
			LastReportDate.Text = .Fields("DataReport").Value
			MinDate.Text = .Fields("MinDataReport").Value
			LastDate.Text = .Fields("DataReport").Value
			.Close()
		End With


		' Fine starts from the latest transaction date and is raised to the latest document date
		' when that is later. The latest report date is read by this query but not used for Fine
		' here, unlike in Command1.
		sql = "SELECT"
		sql += vbCrLf & "  Max(dataTransazione) as DataBil"
		sql += vbCrLf & " , Max(dataReport) AS DataReport"
		sql += vbCrLf & " , Max(DataFattura) as DataDoc"
		sql += vbCrLf & "  FROM Partitadoppia"
		sql += vbCrLf & "  WHERE DataTransazione >" & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If

		Dim y As Date
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' Example: if the latest document date falls after the latest transaction date, Fine
			' ends on the document date; otherwise it keeps the transaction date.
			y = .Fields("DataBil").Value
			Fine.Text = y
			y = .Fields("DataDoc").Value
			If CDate(Fine.Text) < y Then
				Fine.Text = y
			End If
			y = .Fields("DataBil").Value
			If CDate(Fine.Text) < y Then
				Fine.Text = y
			End If
			.Close()
		End With
		' A year beyond 2050 is replaced with 1 December ten years after the current year. The
		' test reads y, which at this point holds the DataBil value.
		If Year(y) > 2050 Then
			y = DateSerial(Year(Today) + 10, 12, 1)
			Fine.Text = y
		End If
		' The loading and grid steps run only when both boxes parse as dates, so an empty or
		' malformed Fine leaves the rate tables and grids as they were.
		If (IsDate(Inizio.Text) And IsDate(Fine.Text)) Then

			Dim dinizio As Date
			Dinizio = CType(Inizio.Text, Date)
			dinizio = CDate(Inizio.Text)
			' dinizio comes from Inizio and FinePeriodo from Fine; both go, together with C_Sede,
			' to the two loading calls.
			FinePeriodo = CType(Fine.Text, Date)

			' The steps run in this order: RiparaCambiUN, the euro rate load, the report rate
			' load, and then the grid rebuild. CheckGr chooses the grouped queries (one row per
			' project and currency) or the detailed ones (one row per posting).
			RiparaCambiUN()
			CaricaTassiEuroATutti(dinizio, FinePeriodo, C_Sede)
			CaricaTassiReportATutti(dinizio, FinePeriodo, C_Sede)
			If CheckGr.CheckState = 1 Then
				RidimensionaMissGroup()
				RidimensionaMissReportGroup()
			Else
				RidimensionaMiss()
				RidimensionaMissReport()
			End If
		End If
	End Sub

	''' <summary>
	''' Shown is raised only on the first display. E_UpdateDataFattura runs before any date is read,
	''' Inizio is seeded with Id_DataEsercizio, the branch list is filled and the start date is
	''' selected for typing. The grids stay empty until ElaboraDate runs from DCSede_Leave or
	''' Command2.
	''' </summary>
	Private Sub CambiApplicaEsercizioAperto_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
		E_UpdateDataFattura()
		Inizio.Text = CStr(Id_DataEsercizio)

		CaricaDcSedi()
		Inizio.Focus()
		With Inizio
			.Select(0, Len(.Text))
		End With
	End Sub


	Private Sub CambiApplicaEsercizioAperto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

		' Drops the two NomePc-suffixed tables that the grid queries read. Errors are ignored, so
		' the form still closes when a table does not exist; Back_Form is called last.
		On Error Resume Next
		sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
		cn.Execute(sql)
		sql = "DROP TABLE  CambiaDiretto" & NomePc
		cn.Execute(sql)
        Back_Form()
    End Sub

	''' <summary>
	''' Converts all open-year rows. It shows how many rows are in scope, widens the period to cover
	''' every date in the data and prunes the rate tables. It then runs the two conversions and the
	''' two checks, changing Label2 before each stage. The work runs on the UI thread, so each label
	''' is refreshed by hand to be painted before the next long step.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		DataRep = True
		Label1.Text = CStr(Now)
		Label1.Refresh()
		sql = "SELECT "
		sql += vbCrLf & "Count(idTransazione) as Conta"
		sql += vbCrLf & "FROM Partitadoppia"
		sql += vbCrLf & "WHERE DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				DataRep = True
				' Label1 shows the current time and the number of open-year rows in the selected
				' branch.
				Label1.Text = CStr(Now) & " Righe da Convertire " & .Fields(0).Value
				Label1.Refresh()
			Else

				DataRep = True
				Label1.Text = CStr(Now)
				Label1.Refresh()
			End If
			.Close()
		End With


		' Nothing runs while IsNt(Fine.Text) holds; focus returns to Fine instead.
		If IsNt(Fine.Text) Then
			Fine.Focus()
			Exit Sub
		End If
		Cursor = Cursors.AppStarting

		Dim y, x, k As Date
		' InizioPeriodo starts at Id_DataEsercizio and k at 31 December of that year. The query
		' below can only move the start earlier and the end later, so the range always covers at
		' least that whole year.
		x = Id_DataEsercizio
		y = Id_DataEsercizio
		InizioPeriodo = Id_DataEsercizio

		k = DateSerial(Year(y), 12, 31)

		sql = "SELECT "
		sql += vbCrLf & " Min(dataTransazione) as MinDataBil"
		sql += vbCrLf & ", Min(dataReport) AS MinDataReport"
		sql += vbCrLf & ", Min(DataFattura) as MinDataDoc"
		sql += vbCrLf & ",Max(dataTransazione) as DataBil"
		sql += vbCrLf & ", Max(dataReport) AS DataReport"
		sql += vbCrLf & ", Max(DataFattura) as DataDoc "
		sql += vbCrLf & "FROM Partitadoppia"
		sql += vbCrLf & "WHERE DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

			' Example: if only the earliest report date precedes Id_DataEsercizio, InizioPeriodo
			' becomes that report date. If none of the three maxima passes the year-end default, k
			' stays at 31 December of the exercise year.
			y = .Fields("MinDataBil").Value
			If y < InizioPeriodo Then
				InizioPeriodo = y
			End If
			y = .Fields("MinDataReport").Value
			If y < InizioPeriodo Then
				InizioPeriodo = y
			End If
			y = .Fields("MinDataDoc").Value
			If y < InizioPeriodo Then
				InizioPeriodo = y
			End If
			y = .Fields("DataBil").Value
			If y > k Then
				k = y
			End If
			y = .Fields("DataReport").Value
			If y > k Then
				k = y
			End If
			y = .Fields("DataDoc").Value
			If y > k Then
				k = y
			End If
			MinDocDate.Text = .Fields("MinDataDoc").Value
			LastDocDate.Text = .Fields("DataDoc").Value
			MinReportDate.Text = .Fields("MinDataReport").Value
			LastReportDate.Text = .Fields("DataReport").Value
			MinDate.Text = .Fields("MinDataReport").Value
			LastDate.Text = .Fields("DataReport").Value
			.Close()
		End With
		y = InizioPeriodo

		' A k in a year beyond 2050 is capped at 1 December ten years after the current year, the
		' same cap ElaboraDate applies to Fine.
		If Year(k) > 2050 Then
			k = DateSerial(Year(Today) + 10, 12, 1)
		End If

		' The rate tables are pruned before converting. CambiInfoEuro and CambiUIC lose rows with
		' a Null IsoValuta or whose Inizio and Fine have different month numbers (the year is not
		' compared). A second pass removes rows that fail the IsoValuta > '' test.
		sql = "delete from  CambiInfoEuro WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
		cn.Execute(sql)
		sql = "delete from  CambiUIC WHERE IsoValuta IS NULL or not (Month( Inizio)= Month(Fine))"
		cn.Execute(sql)
		sql = "delete from  CambiInfoEuro WHERE  NOT IsoValuta > ''"
		cn.Execute(sql)
		sql = "delete from  CambiUIC WHERE NOT IsoValuta > ''"
		cn.Execute(sql)


		' CambiUN gets the same IsoValuta pruning and then a duplicate pass. A row is deleted when
		' another row shares its IsoValuta and Inizio, and its Id is the smallest among the rows
		' with that IsoValuta and Inizio whose Fine is not after its own.
		sql = "delete from  CambiUN WHERE IsoValuta IS NULL OR NOT IsoValuta > ''"
		cn.Execute(sql)
		sql = "delete From CambiUN"
		' Example: take two rows with the same IsoValuta and Inizio, Id 5 ending earlier and Id 9
		' ending later. For Id 5 the smallest qualifying Id is 5, so it is deleted. For Id 9 the
		' smallest qualifying Id is also 5, so Id 9 stays.
		sql += vbCrLf & " Where ((Select COUNT(Inizio) As Expr1"
		sql += vbCrLf & "          From  CambiUn AS CIF"
		sql += vbCrLf & "              Where (IsoValuta =  CambiUn.IsoValuta) "
		sql += vbCrLf & "              And (Inizio =  CambiUn.Inizio)) > 1)"
		sql += vbCrLf & " And Id  =   (SELECT      Min(Id) AS Expr1"
		sql += vbCrLf & "              From  CambiUn AS CIF"
		sql += vbCrLf & "               Where (IsoValuta =  CambiUn.IsoValuta) "
		sql += vbCrLf & "              And (Inizio =  CambiUn.Inizio) "
		sql += vbCrLf & "              And (Fine <=  CambiUn.Fine)"
		sql += vbCrLf & "              ) "
		cn.Execute(sql)

		Label2.Text = "Converto i Valori del Bilancio"
		Label2.Refresh()
		' Both conversions use the widened InizioPeriodo to k range and C_Sede, not the Inizio and
		' Fine boxes. Bookkeeping values are converted before report values.
		Applica_NewTassiEuroATutti(InizioPeriodo, K, C_Sede)
		Label2.Text = "Converto i Rendiconti"
		Label2.Refresh()
		Applica_NewTassiReportTutti(InizioPeriodo, K, C_Sede)
		Dim y1 As Date
		y1 = DateSerial(Year(Id_DataEsercizio) + 10, 12, 31)
		Label2.Text = "Controllo gli arrotondamenti"
		Label2.Refresh()
		' The rounding check and the report balance check run only after both conversions have
		' finished.
		ControllaArrotondamentoTuttiFast()
		Label2.Text = "Controllo le quadrature reports "
		Label2.Refresh()
		ControllaQuadraturaTuttoFast()
		Label2.Text = "Done....." & CStr(Now)
		Label2.Refresh()

		' The shared selection globals are cleared so a form opened later does not inherit a
		' project or currency from this run.
		Id_Valuta = 0
		Id_Progetto = 0
        Cursor = Cursors.Default
    End Sub
    Private Sub Salva()
        ' Saves the current workbook under the base name Cambi through SalvaXls and restores the
        ' normal cursor.
        NomeFile = "Cambi"
        SalvaXls(NomeFile)
		Cursor = Cursors.Default
	End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
		' Clears DataFat and the selection globals before closing; FormClosed then drops the work
		' tables.
		DataFat = False
		Id_Progetto = 0
		Id_Valuta = 0
        Me.Close()
    End Sub

	Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
		With Inizio
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
		' Enter (13) and Tab (9) are swallowed and only move focus to Fine, so the check of the
		' typed date happens in Inizio_Leave.
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Fine.Focus()
		End If
	End Sub

	Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
		' Non-empty text that Formatta_data rejects keeps focus in Inizio with all its text
		' selected. Accepted text is written back as Formatta_data returned it in Val_Data. Text
		' for which IsNt holds is left untouched.
		Val_Data = Inizio.Text
		Formatta_data(Val_Data, valida)
		If valida = False And IsNt(Val_Data) = False Then
			With Inizio
				.Select(0, Len(.Text))
			End With
			Inizio.Focus()

		Else
			If valida = True Then
				Inizio.Text = Val_Data
				Exit Sub
			End If
		End If

	End Sub

	Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
		With Fine
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		' Fine is checked on Enter or Tab rather than on Leave, with the same Formatta_data rules
		' as Inizio. Focus then moves to DCSede, whose Leave handler is what runs ElaboraDate.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Val_Data = Fine.Text
			Formatta_data(Val_Data, valida)
			If valida = False And IsNt(Val_Data) = False Then
				With Fine
					.Select(0, Len(.Text))
				End With
				Fine.Focus()
			Else
				If valida = True Then
					Fine.Text = Val_Data
				End If
			End If
			DCSede.Focus()
		End If
	End Sub
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted

		' SelectionChangeCommitted is raised only for picks made by the user. With nothing
		' selected C_Sede keeps its value; otherwise the selected IdSede becomes C_Sede and the
		' city is reloaded from elencosedi.
		If DCSede.SelectedValue Is Nothing Then Exit Sub
		C_Sede = CDbl(DCSede.SelectedValue)
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

		If Not IsNt(C_Sede) Then
			DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
			On Error Resume Next
		End If
		Command2.Focus()
	End Sub


	Private Sub DCSede_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.Leave
		' ElaboraDate runs each time focus leaves DCSede, even when the branch is unchanged, so
		' leaving this box always reloads the rates and rebuilds the grids.
		Cursor = Cursors.AppStarting
		ElaboraDate()
		Cursor = Cursors.Default
	End Sub

	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
		With DCSede
			DCSede.Select(0, (Len(DCSede.Text)))
		End With
	End Sub


	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		' Enter reloads the city text for the current C_Sede and moves to Command2 without
		' changing C_Sede. The focus change fires DCSede_Leave.
		If Asc(e.KeyChar) = CInt(Keys.Enter) Then
			e.Handled = True
			If Not IsNt(C_Sede) Then
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
			End If
			Command2.Focus()
		End If

	End Sub

	Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
		' Delete without Shift clears the branch by setting C_Sede to 0, the value CaricaDcSedi
		' also assigns; the text in the box is left as typed.
		If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
			C_Sede = 0
			On Error Resume Next
		End If
	End Sub

	Private Sub CheckGr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckGr.CheckedChanged
		' Switches both grids between the grouped and the detailed queries, but only when both
		' boxes hold dates. The rate tables are not reloaded, so the grids reflect the tables as
		' the last ElaboraDate left them.
		If Not IsDate(Inizio.Text) Then Exit Sub
		If Not IsDate(Fine.Text) Then Exit Sub
		Cursor = Cursors.AppStarting
		If CheckGr.CheckState = 1 Then
			RidimensionaMissGroup()
			RidimensionaMissReportGroup()
		Else
			RidimensionaMiss()
			RidimensionaMissReport()
		End If
		Cursor = Cursors.Default
	End Sub

	Private Sub Command24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command24.Click
		' Builds a four-sheet workbook from ExpForm.xlsx in NomeFolderTemp. The template sheet is
		' copied three times and the copies are named Tassi Report, Tassi Bilancio Dettaglio and
		' Tassi Report Dettaglio. The original sheet is then renamed Tassi Bilancio.
		Dim FileExp As String = NomeFolderTemp + "\ExpForm.xlsx"

		GetExcel(FileExp)
		FocusSheet("ExpForm")
		MyXl.Application.Visible = True
		MyXl.Application.Sheets("ExpForm").Select()
		MyXl.Application.Sheets("ExpForm").Copy(After:=MyXl.Application.Sheets("ExpForm"))
		' Sheets 2, 3 and 4 are addressed by position right after each copy. This relies on
		' ExpForm being the first sheet, so each copy lands at the next position.
		MyXl.Application.Sheets(2).Select()
		Stringa = "Tassi Report"
		MyXl.Application.Sheets(2).Name = Stringa
		MyXl.Application.Sheets("ExpForm").Select()
		MyXl.Application.Sheets("ExpForm").Copy(After:=MyXl.Application.Sheets(2))
		MyXl.Application.Sheets(3).Select()
		Stringa = "Tassi Bilancio Dettaglio"
		MyXl.Application.Sheets(3).Name = Stringa
		MyXl.Application.Sheets("ExpForm").Select()
		MyXl.Application.Sheets("ExpForm").Copy(After:=MyXl.Application.Sheets(3))
		MyXl.Application.Sheets(4).Select()
		Stringa = "Tassi Report Dettaglio"
		MyXl.Application.Sheets(4).Name = Stringa
		Stringa = "Tassi Bilancio"
		FocusSheet("ExpForm")
		MyXl.Application.Sheets("ExpForm").Name = Stringa
		FocusSheet(Stringa)
		MyXl.Application.Sheets("Tassi Bilancio").Select()
		FocusSheet(Stringa)
		' Only the pair of sheets that matches the current CheckGr mode receives data; the other
		' two stay as template copies. The saved file name records which mode was exported.
		If CheckGr.CheckState = 1 Then
			Stringa = "Tassi Bilancio"
			FocusSheet(Stringa)
			MyXl.Application.Sheets(Stringa).Select()

			' Each grid is copied through the clipboard. All cells are selected, placed on the
			' clipboard, pasted at A1 and sized, and then column A is deleted with the remaining
			' cells shifted left.
			DataGridMiss.SelectAll()
			Clipboard.SetDataObject(DataGridMiss.GetClipboardContent)
			xlSheet.Range("A1").Activate()
			xlSheet.Paste()
			xlSheet.Cells.Select()
			xlSheet.Cells.RowHeight = 14.4
			xlSheet.Cells.EntireColumn.AutoFit()
			xlSheet.Cells.EntireRow.AutoFit()
			xlSheet.Columns("A:A").Select()
			MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)



			Stringa = "Tassi Report"
			FocusSheet(Stringa)
			MyXl.Application.Sheets(Stringa).Select()

			DataGridMissR.SelectAll()
			Clipboard.SetDataObject(DataGridMissR.GetClipboardContent)
			xlSheet.Range("A1").Activate()
			xlSheet.Paste()
			xlSheet.Cells.Select()
			xlSheet.Cells.RowHeight = 14.4
			xlSheet.Cells.EntireColumn.AutoFit()
			xlSheet.Cells.EntireRow.AutoFit()
			xlSheet.Columns("A:A").Select()
			MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

			' Excel is hidden again before SalvaXls saves the grouped export as
			' ErroriCambiMissingGroup.
			MyXl.Application.Visible = False
			SalvaXls("ErroriCambiMissingGroup")
		Else
			Stringa = "Tassi Bilancio Dettaglio"
			FocusSheet(Stringa)
			MyXl.Application.Sheets(Stringa).Select()

			DataGridMiss.SelectAll()
			Clipboard.SetDataObject(DataGridMiss.GetClipboardContent)
			xlSheet.Range("A1").Activate()
			xlSheet.Paste()
			xlSheet.Cells.Select()
			xlSheet.Cells.RowHeight = 14.4
			xlSheet.Cells.EntireColumn.AutoFit()
			xlSheet.Cells.EntireRow.AutoFit()
			xlSheet.Columns("A:A").Select()
			MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

			Stringa = "Tassi Report Dettaglio"
			FocusSheet(Stringa)
			MyXl.Application.Sheets(Stringa).Select()

			DataGridMissR.SelectAll()
			Clipboard.SetDataObject(DataGridMissR.GetClipboardContent)
			xlSheet.Range("A1").Activate()
			xlSheet.Paste()
			xlSheet.Cells.Select()
			xlSheet.Cells.RowHeight = 14.4
			xlSheet.Cells.EntireColumn.AutoFit()
			xlSheet.Cells.EntireRow.AutoFit()
			xlSheet.Columns("A:A").Select()
			MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

			' The detailed export is saved as ErroriCambiMissingDettaglio.
			MyXl.Application.Visible = False
			SalvaXls("ErroriCambiMissingDettaglio")
		End If

    End Sub

	Private Sub DataGridMiss_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridMiss.DoubleClick
		' Opens the rate form for a project listed in grouped mode; in detailed mode a
		' double-click only records the positions. Errors are skipped, so a click with no current
		' row leaves PosDgv1 and PosStart1 unchanged.
		On Error Resume Next
		If IsNt(DataGridMiss.Rows.Count) Then
			Exit Sub
		End If
		If Not IsNt(DataGridMiss.Rows.Count) Then
			On Error Resume Next
			PosStart1 = DataGridMiss.FirstDisplayedScrollingRowIndex
			PosDgv1 = DataGridMiss.CurrentRow.Index
		End If


		If CheckGr.Checked Then
			' Id, IDValutareport and IdWhat come from hidden columns that only the grouped query
			' returns. Id_Progetto and Id_Valuta are set before LoadForm, so they are in place
			' when the rate form opens; this form is hidden, not closed, and keeps its state.
			Id_Progetto = CType(DataGridMiss.Rows(CInt(PosDgv1)).Cells("Id").Value, Double)
			Id_Valuta = CType(DataGridMiss.Rows(CInt(PosDgv1)).Cells("IDValutareport").Value, Double)
			sql += vbCrLf & " , Pr.ID"
			sql += vbCrLf & " , Pr.IDValutareport"
			sql += vbCrLf & " , Pr.IDWhat"

			' IdWhat picks the form. 1 opens CambInfoEuro and 2 opens CambiUic. 3 opens
			' CambiTabella only when Id_Valuta is 1001, otherwise it shows a message and stops. 5
			' opens CambiUic or CambInfoEuro depending on F_UsaUic. 7 opens cambiFissi with the
			' period copied into its date boxes. Any other value only sets Ripeti.
			Select Case CInt(DataGridMiss.Rows(CInt(PosDgv1)).Cells("IdWhat").Value)
				Case 1
					LoadForm("CambInfoEuro", True)
					Hide()
				Case 2
					LoadForm("CambiUic", True)
					Hide()
				Case 3
					If Id_Valuta <> 1001 Then
						MsgBox("Only to Euro")
						Exit Sub
					End If
					LoadForm("CambiTabella", True)
					Hide()
				Case 5
					If Id_Valuta <> 1001 Then
						MsgBox("Only to Euro")
					End If
					If F_UsaUic() Then
						LoadForm("CambiUic", True)
						Hide()
					Else
						LoadForm("CambInfoEuro", True)
						Hide()
					End If
				Case 7
					LoadForm("cambiFissi", True)
					My.Forms.CambiFissi.DataInizio.Text = Inizio.Text
					My.Forms.CambiFissi.DataFine.Text = Fine.Text
					Hide()
				Case Else
					Ripeti = True
			End Select
		End If
	End Sub
	Private Sub DataGridMissR_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridMissR.DoubleClick

		' In grouped mode this follows DataGridMiss's navigation for the report grid, except that
		' Id_Progetto is cleared before the forms of cases 1, 2 and 5. In detailed mode it opens
		' the selected posting for correction instead.
		On Error Resume Next
		If IsNt(DataGridMissR.Rows.Count) Then
			Exit Sub
		End If
		If Not IsNt(DataGridMissR.Rows.Count) Then
			On Error Resume Next
			PosStart1 = DataGridMissR.FirstDisplayedScrollingRowIndex
			PosDgv1 = DataGridMissR.CurrentRow.Index
		End If

		If CheckGr.Checked Then
			Id_Progetto = CType(DataGridMissR.Rows(CInt(PosDgv1)).Cells("Id").Value, Double)
			Id_Valuta = CType(DataGridMissR.Rows(CInt(PosDgv1)).Cells("IDValutareport").Value, Double)
			sql += vbCrLf & " , Pr.ID"
			sql += vbCrLf & " , Pr.IDValutareport"
			sql += vbCrLf & " , Pr.IDWhat"

			' Example: a grouped row with IdWhat 5 clears Id_Progetto, opens CambiUn, copies
			' Inizio into its start box and hides this form.
			Select Case CInt(DataGridMissR.Rows(CInt(PosDgv1)).Cells("IdWhat").Value)
				Case 1
					If Id_Valuta <> 1001 Then
						MsgBox("Only to Euro")
					End If
					Id_Progetto = 0
					LoadForm("CambInfoEuro", True)
					Hide()
				Case 2
					If Id_Valuta <> 1001 Then
						MsgBox("Only to Euro")
					End If
					Id_Progetto = 0
					LoadForm("CambiUic", True)
					Hide()
				Case 5
					Id_Progetto = 0
					LoadForm("CambiUn", True)
					My.Forms.CambiUn.Inizio.Text = Inizio.Text
					Hide()
				Case 3
					If Id_Valuta <> 1001 Then
						MsgBox("Only to Euro")
						Exit Sub
					End If
					LoadForm("CambiTabella", True)
					Hide()
				Case 7
					LoadForm("cambiFissi", True)
					My.Forms.CambiFissi.DataInizio.Text = Inizio.Text
					My.Forms.CambiFissi.DataFine.Text = Fine.Text
					Hide()
				Case Else
					Ripeti = True
			End Select
		Else
			On Error Resume Next
			Me.Cursor = Cursors.Default
			' The detailed mode works only on the partitadoppia ledger. When IsNt(NomeContabilità)
			' holds it is first set to that name; any other name stops here.
			If IsNt(NomeContabilità) Then
				NomeContabilità = "partitadoppia"
			End If
			If LCase(NomeContabilità) <> "partitadoppia" Then
				Exit Sub
			End If
			If IsNt(DataGridMissR.Rows.Count) Then
				Exit Sub
			End If
			On Error Resume Next
			PosStart1 = DataGridMissR.FirstDisplayedScrollingRowIndex
			PosDgv1 = DataGridMissR.CurrentRow.Index
			C_Rig = PosDgv1


			' The posting number must be present and not negative. It comes from
			' NumeroTransazione, index 12 of the detailed report query, and the branch from
			' IDSede, index 14. Only indices 0 to 12 are visible, but hidden cells can still be
			' read by name.
			If IsNt(DataGridMissR.Rows(DataGridMissR.CurrentRow.Index).Cells("numerotransazione").Value) Then
				Exit Sub
			End If
			If (DataGridMissR.Rows(DataGridMissR.CurrentRow.Index).Cells("numerotransazione").Value) < 0 Then
				Exit Sub
			End If
			N_transizione = DataGridMissR.Rows(DataGridMissR.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_Passaggio = DataGridMissR.Rows(DataGridMissR.CurrentRow.Index).Cells("idsede").Value


			' Only postings for which IsNt(SezIva) holds go to Correggi_Contabilità. Errore is
			' reset first and is read afterwards; this form hides only when Errore stays False,
			' leaving Ripeti True.
			If IsNt(DataGridMissR.Rows(DataGridMissR.CurrentRow.Index).Cells("SezIva").Value) Then
				Errore = False
				Ripeti = True
				Correggi_Contabilità()
				If Errore Then
					Ripeti = False
					Exit Sub
				Else
					Ripeti = True
					Hide()
				End If
			End If
		End If

	End Sub
	Private Sub DataGridMiss_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridMiss.KeyUp
		' Any key first records the scroll and current-row positions; Ctrl+P also opens Project
		' for the row's Id. Id is hidden column 12 in the detailed query and hidden column 9 in
		' the grouped one, and both queries return it.
		On Error Resume Next
		If IsNt(DataGridMiss.Rows.Count) Then
			Exit Sub
		End If
		PosStart1 = DataGridMiss.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGridMiss.CurrentRow.Index

		If e.KeyCode = Keys.P And e.Control Then
			Id_Progetto = CType(DataGridMiss.Rows(CInt(PosDgv1)).Cells("Id").Value, Double)
			LoadForm("Project", True)
			Hide()
		End If
	End Sub
	Private Sub DataGridMissR_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridMissR.KeyUp
		' Same as DataGridMiss_KeyUp for the report grid. Here Id is hidden column 13 in the
		' detailed query and 9 in the grouped one.
		On Error Resume Next
		If IsNt(DataGridMissR.Rows.Count) Then
			Exit Sub
		End If
		PosStart1 = DataGridMissR.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGridMissR.CurrentRow.Index

		If e.KeyCode = Keys.P And e.Control Then
			Id_Progetto = CType(DataGridMissR.Rows(CInt(PosDgv1)).Cells("Id").Value, Double)
			LoadForm("Project", True)
			Hide()
		End If
	End Sub

	Private Sub Command2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
		On Error Resume Next
		' Resets the start date to Id_DataEsercizio, discarding any date the user typed, and
		' recomputes with ElaboraDate.
		Inizio.Text = CStr(Id_DataEsercizio)
		Cursor = Cursors.AppStarting
		ElaboraDate()
		Cursor = Cursors.Default
	End Sub
	Private Sub TraduciFormCambiApplicaEsercizioAperto()
		On Error Resume Next
		' Captions have EN, ES, PO and FR cases; any other Id_LinguaClient value falls to the Case
		' Else texts.
		Select Case Id_LinguaClient
			Case "EN"
				Command1.Text = "Convert Bookkeeping"
				Label25.Text = "Convert All Reports in Bookkeeping"
			Case "ES"
				Command1.Text = "Conversión Contabilidad "
				Label25.Text = "Cambio Fijo"
			Case "PO"
				Command1.Text = "Conversion Contabilidade "
				Label25.Text = "Câmbio Fixo"
			Case "FR"
				Command1.Text = "Conversion de comptabilité"
				Label25.Text = "Taux fixe Echange"
			Case Else
				Command1.Text = "Conversione contabilità"
				Label25.Text = "Converti Contabilità e Rendiconti"
		End Select
		Select Case Id_LinguaClient
			Case "EN"
				Label15.Text = "Branch"
			Case "ES"
				Label15.Text = "Sucursal"
			Case "PO"
				Label15.Text = "Ramo"
			Case "FR"
				Label15.Text = "Branche"
			Case Else
				Label15.Text = "Sede"
		End Select
		Select Case Id_LinguaClient
			Case "EN"
				Label3.Text = "1St Doc Date"
				Label4.Text = "Last Doc Date"

				Label5.Text = "1St Report Date"
				Label6.Text = "Last Report Date"

				Label7.Text = "1St  Date"
				Label8.Text = "Last Date"
			Case "ES"
				Label3.Text = "Fecha 1.er documento"
				Label4.Text = "Fecha último documento"

				Label5.Text = "Fecha 1.er informe"
				Label6.Text = "Último fecha  informe"

				Label7.Text = "1.ª fecha"
				Label8.Text = "Última fecha"
			Case "PO"
				Label3.Text = "1ª Data do Documento"
				Label4.Text = "Ultimo documento"

				Label5.Text = "1º Data Relatório"
				Label6.Text = "último relatório"

				Label7.Text = "1º Data"
				Label8.Text = "Última data"
			Case "FR"
				Label3.Text = "Date du 1er document"
				Label4.Text = "Date du dernier document"

				Label5.Text = "Date du 1er rapport"
				Label6.Text = "Date du dernier rapport"

				Label7.Text = "Date du 1er rapport"
				Label8.Text = "Date du dernier rapport"
			Case Else
				Label3.Text = "1° Data Doc"
				Label4.Text = "Ultima Data Doc"

				Label5.Text = "1° Data Report"
				Label6.Text = "Ultima Data Report"

				Label7.Text = "1° Data Bil."
				Label8.Text = "Ultima Data Bilancio"
		End Select


		Select Case Id_LinguaClient
			Case "EN"
				Label10.Text = "Bookkeeping"
			Case "ES"
				Label10.Text = "Contabilidad"
			Case "PO"
				Label10.Text = "Contabilidade"
			Case "FR"
				Label10.Text = "Comptabilité"
			Case Else
				Label10.Text = "Contabilità"
		End Select


		Select Case Id_LinguaClient
			Case "EN"
				Label29.Text = "Group Values"
			Case "ES"
				Label29.Text = "Grupo Valores"
			Case "PO"
				Label29.Text = "Grupo Valores"
			Case "FR"
				Label29.Text = "Groupe Valeurs"
			Case Else
				Label29.Text = "Raggruppa"
		End Select


		Select Case Id_LinguaClient
			Case "EN"
				Label9.Text = "Missing Rates - DoubleClick to access the rates, <Ctrl> + P to update the project"
			Case "ES"
				Label9.Text = "Errores en el tipo de cambio: haga doble clic para acceder a los tipos de cambio, <Ctrl> + P para corregir el proyecto"
			Case "PO"
				Label9.Text = "Erros de Taxa de Câmbio - Clique duas vezes para aceder às Taxas, <Ctrl> + P para corrigir o Projeto"
			Case "FR"
				Label9.Text = "Erreurs de taux de change - Double-cliquez pour accéder aux taux, <Ctrl> + P pour corriger le projet"
			Case Else
				Label9.Text = "Errori Tasso Di Cambio - DoubleClick per accedere ai Tassi, <Ctrl> + P per correggere il Progetto"
		End Select
	End Sub
	''' <summary>
	''' Lists, one row per posting, the open-year rows in a currency other than 1001 that have no
	''' covering entry in CambiaDiretto plus NomePc for their project and currency. The date tested
	''' depends on the project flags: DataFattura when UseDDoc is 1, DataReport when UseDDoc is 0
	''' and UseDReport is 1, and DataTransazione when both are 0.
	''' </summary>
	Private Sub RidimensionaMiss()
		On Error Resume Next
		sql = " SELECT        "
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , Pr.IdDateStart"
		sql += vbCrLf & " , Pr.IdDateProroga"
		sql += vbCrLf & " , Pr.DateReportLocked"
		' The CambiWhat column name is spliced in from Id_LinguaClient, so every language code in
		' use must exist as a column there. The alias IT keeps one column name whatever the
		' language.
		sql += vbCrLf & " , CW." & Id_LinguaClient & " AS IT"

		sql += vbCrLf & " , V.descrizione as Val"
		sql += vbCrLf & " , V1.descrizione as ValRep"
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		sql += vbCrLf & " , P.DataFattura"
		sql += vbCrLf & " , P.DataReport"
		sql += vbCrLf & " , P.DataTransazione"
		sql += vbCrLf & " , Pr.ID"
		sql += vbCrLf & " FROM "
		sql += vbCrLf & " partitadoppia AS P"
		sql += vbCrLf & " INNER JOIN progetti AS PR ON P.IdProgetto = PR.ID "
		sql += vbCrLf & " INNER JOIN valute AS V ON V.Id = P.IdValuta "
		sql += vbCrLf & " LEFT JOIN valute AS V1 ON V1.Id = PR.IdValutaReport"
		sql += vbCrLf & " INNER JOIN CambiWhat AS CW ON PR.IdWhat = CW.ID"
		sql += vbCrLf & " WHERE"
		sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If

		' Each NOT EXISTS carries its own flag test, so for flags of 0 or 1 only one subquery can
		' match and the other two always pass. Example: with UseDDoc 0, UseDReport 1 and a
		' DataReport after every Fine for that project and currency, the second subquery finds
		' nothing and the posting is listed.
		sql += vbCrLf & " AND NOT P.IdValuta = 1001"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDiretto" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.DataFattura"
		sql += vbCrLf & "  AND Fine >= P.DataFattura)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 1)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDiretto" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.Datareport"
		sql += vbCrLf & "  AND Fine >= P.Datareport)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 0 AND Pr.UseDReport = 1)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "   AND NOT Exists (SELECT IdValuta FROM CambiaDiretto" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.DataTransazione"
		sql += vbCrLf & "  AND Fine >= P.DataTransazione)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 0 AND Pr.UseDReport = 0)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & " ORDER BY"
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , CW." & Id_LinguaClient
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		sql += vbCrLf & " , P.DataTransazione"
		' Apri_Cs is called before the command is created from cs, and Cs_close is given cs and
		' the command once the grid is bound.
		Apri_Cs()
		Dim dt As DataTable = New DataTable
		Command = cs.CreateCommand
		' From here on, errors jump to L5, which shows the message, writes the SQL through
		' SalvaInTxtComando and resumes at the next statement. A failing query therefore still
		' reaches the formatting code below.
		On Error GoTo L5
		Command.CommandText = sql
		StringaExportDataGrid2 = Command.CommandText
		dt.Clear()
		dt.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGridMiss.InitializeLifetimeService()

		Dim bs As BindingSource
		' A new BindingSource over the fresh DataTable replaces the previous data each time. The
		' grid is writable only while every header cell is wrapped in
		' DataGridViewAutoFilterColumnHeaderCell, and it is set read-only again afterwards.
		bs = New BindingSource(dt, Nothing)

		DataGridMiss.ReadOnly = False
		DataGridMiss.DataSource = bs

		' Force the programmatic filtering support:
		If DataGridMiss.DataSource IsNot Nothing Then
			For Each column As DataGridViewColumn In DataGridMiss.Columns
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next column
		End If

		DataGridMiss.AutoResizeColumns()
		DataGridMiss.AutoResizeRows()

		Cs_close(cs, Command)

		DataGridMiss.ReadOnly = True
		On Error Resume Next
		' Headers are assigned by position, so they follow the SELECT order, from 0 TitoloBreve to
		' 11 DataTransazione. Adding or moving a selected column shifts every header after it.
		Select Case Id_LinguaClient
			Case "EN"
				DataGridMiss.Columns(0).HeaderText = "Project"
				DataGridMiss.Columns(1).HeaderText = "Start Date"
				DataGridMiss.Columns(2).HeaderText = "Extension"
				DataGridMiss.Columns(3).HeaderText = "Report Locked"
				DataGridMiss.Columns(4).HeaderText = "Exchange Rate"
				DataGridMiss.Columns(5).HeaderText = "Currency"
				DataGridMiss.Columns(6).HeaderText = "Report Currency"
				DataGridMiss.Columns(7).HeaderText = "Use Report Date"
				DataGridMiss.Columns(8).HeaderText = "Use Doc Date"
				DataGridMiss.Columns(9).HeaderText = "Document Date"
				DataGridMiss.Columns(10).HeaderText = "Report Date"
				DataGridMiss.Columns(11).HeaderText = "Balance Sheet Date"
			Case "ES"
				DataGridMiss.Columns(0).HeaderText = "Proyecto"
				DataGridMiss.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMiss.Columns(2).HeaderText = "Extensión"
				DataGridMiss.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMiss.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMiss.Columns(5).HeaderText = "Divisa"
				DataGridMiss.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMiss.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMiss.Columns(8).HeaderText = "Usar fecha del doc."
				DataGridMiss.Columns(9).HeaderText = "Fecha del documento"
				DataGridMiss.Columns(10).HeaderText = "Fecha del informe"
				DataGridMiss.Columns(11).HeaderText = "Fecha del balance"
			Case "PO"
				DataGridMiss.Columns(0).HeaderText = "Proyecto"
				DataGridMiss.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMiss.Columns(2).HeaderText = "Extensión"
				DataGridMiss.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMiss.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMiss.Columns(5).HeaderText = "Divisa"
				DataGridMiss.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMiss.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMiss.Columns(8).HeaderText = "Usar fecha del documento"
				DataGridMiss.Columns(9).HeaderText = "Fecha del documento"
				DataGridMiss.Columns(10).HeaderText = "Fecha del informe"
				DataGridMiss.Columns(11).HeaderText = "Fecha del balance"
			Case "FR"
				DataGridMiss.Columns(0).HeaderText = "Projet"
				DataGridMiss.Columns(1).HeaderText = "Date de début"
				DataGridMiss.Columns(2).HeaderText = "Extension"
				DataGridMiss.Columns(3).HeaderText = "Rapport verrouillé"
				DataGridMiss.Columns(4).HeaderText = "Taux de change"
				DataGridMiss.Columns(5).HeaderText = "Devise"
				DataGridMiss.Columns(6).HeaderText = "Devise du rapport"
				DataGridMiss.Columns(7).HeaderText = "Utiliser la date du rapport"
				DataGridMiss.Columns(8).HeaderText = "Utiliser la date du document"
				DataGridMiss.Columns(9).HeaderText = "Date du document"
				DataGridMiss.Columns(10).HeaderText = "Date du rapport"
				DataGridMiss.Columns(11).HeaderText = "Date du bilan"
			Case Else
				DataGridMiss.Columns(0).HeaderText = "Progetto"
				DataGridMiss.Columns(1).HeaderText = "Data Inizio"
				DataGridMiss.Columns(2).HeaderText = "Estensione"
				DataGridMiss.Columns(3).HeaderText = "Report Locked"
				DataGridMiss.Columns(4).HeaderText = "Tipo di Cambio"
				DataGridMiss.Columns(5).HeaderText = "Valuta"
				DataGridMiss.Columns(6).HeaderText = "Valuta Report"
				DataGridMiss.Columns(7).HeaderText = "Usa Data Report"
				DataGridMiss.Columns(8).HeaderText = "Usa Data Doc"
				DataGridMiss.Columns(9).HeaderText = "Data Documento"
				DataGridMiss.Columns(10).HeaderText = "Data Report"
				DataGridMiss.Columns(11).HeaderText = "Data Bilancio"

		End Select
		DataGridMiss.Columns(0).Width = 150
		DataGridMiss.Columns(1).Width = 70
		DataGridMiss.Columns(2).Width = 70
		DataGridMiss.Columns(3).Width = 70
		DataGridMiss.Columns(4).Width = 150
		DataGridMiss.Columns(5).Width = 50
		DataGridMiss.Columns(6).Width = 50
		DataGridMiss.Columns(7).Width = 40
		DataGridMiss.Columns(8).Width = 40
		DataGridMiss.Columns(9).Width = 70
		DataGridMiss.Columns(10).Width = 70
		DataGridMiss.Columns(11).Width = 70

		' Columns from index 12 on (here only Pr.ID) are hidden but stay in the grid, where KeyUp
		' reads Id.
		For i = 12 To DataGridMiss.Columns.Count - 1
			DataGridMiss.Columns(i).Visible = False
		Next
		On Error Resume Next

		' Selection is restored from PosStart1 and PosDgv1 after the rebuild. If the saved index
		' is past the last row of the new data, the assignment raises an error and Resume Next
		' skips it.
		DataGridMiss.Rows(0).Selected = False
		If Not IsNt((PosDgv1)) Then
			DataGridMiss.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
			DataGridMiss.Rows(DataGridMiss.FirstDisplayedScrollingRowIndex).Selected = False
			DataGridMiss.Rows(0).Selected = False
			DataGridMiss.Rows(CInt(PosDgv1)).Selected = True
		End If
		Exit Sub
' Resume Next returns to the statement after the one that failed, so the method still runs to its
' end.
L5:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next
	End Sub
	''' <summary>
	''' Detailed list for the report conversion. It selects open-year postings whose currency
	''' differs from the project's IdValutaReport and for which CambiaDirettoReport plus NomePc has
	''' no row with the same project, posting currency and report currency covering the date chosen
	''' by the flags, using the same three-way choice as RidimensionaMiss. It also returns
	''' NumeroTransazione, IDSede and SezIva for the double-click handler.
	''' </summary>
	Private Sub RidimensionaMissReport()
		On Error GoTo L0
L0:
		sql = " SELECT        "
		sql += vbCrLf & "  PR.TitoloBreve"
		sql += vbCrLf & "  , Pr.IdDateStart"
		sql += vbCrLf & "  , Pr.IdDateProroga"
		sql += vbCrLf & "  , Pr.DateReportLocked"
		' CW.EN is used here whatever Id_LinguaClient is, in both the SELECT and the ORDER BY.
		sql += vbCrLf & "  , CW.EN"

		sql += vbCrLf & "  , V.descrizione as Val"
		sql += vbCrLf & "  , V1.descrizione as ValRep"
		sql += vbCrLf & "  , PR.UseDReport"
		sql += vbCrLf & "  , PR.UseDDoc"
		sql += vbCrLf & "  , P.DataFattura"
		sql += vbCrLf & "  , P.DataReport"
		sql += vbCrLf & "  , P.DataTransazione"
		sql += vbCrLf & "  , P.NumeroTransazione"
		sql += vbCrLf & "  , Pr.ID"
		sql += vbCrLf & "  , P.IDSede"
		sql += vbCrLf & "  , P.SezIva"
		sql += vbCrLf & "  FROM "
		sql += vbCrLf & "  partitadoppia AS P"
		sql += vbCrLf & "  INNER JOIN progetti AS PR ON P.IdProgetto = PR.ID "
		sql += vbCrLf & "  INNER JOIN valute AS V ON V.Id = P.IdValuta "
		sql += vbCrLf & "  LEFT JOIN valute AS V1 ON V1.Id = PR.IdValutaReport"
		sql += vbCrLf & "  INNER JOIN CambiWhat AS CW ON PR.IdWhat = CW.ID"
		sql += vbCrLf & "  WHERE"
		sql += vbCrLf & " P.DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		' Projects whose IdValutaReport is Null drop out, because comparing with Null is never
		' true in SQL, and NOT of an unknown result stays unknown.
		sql += vbCrLf & "  AND NOT P.IdValuta = PR.IdValutaReport"
		sql += vbCrLf & "   AND NOT Exists (SELECT IdValuta FROM CambiaDirettoReport" & NomePc & ""
		sql += vbCrLf & "   WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "   AND IdValuta = P.IdValuta"
		sql += vbCrLf & "   AND IdValutaReport = PR.IdValutaReport"
		sql += vbCrLf & "   AND ("
		sql += vbCrLf & "   ((Inizio <= P.DataFattura"
		sql += vbCrLf & "   AND Fine >= P.DataFattura)"
		sql += vbCrLf & "   AND Pr.UseDDoc = 1)"
		sql += vbCrLf & "   )"
		sql += vbCrLf & "   )"
		sql += vbCrLf & "   AND NOT Exists (SELECT IdValuta FROM CambiaDirettoReport" & NomePc & ""
		sql += vbCrLf & "   WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "   AND IdValuta = P.IdValuta"
		sql += vbCrLf & "   AND IdValutaReport = PR.IdValutaReport"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "   ((Inizio <= P.Datareport"
		sql += vbCrLf & "   AND Fine >= P.Datareport)"
		sql += vbCrLf & "   AND Pr.UseDDoc = 0 AND Pr.UseDReport = 1)"
		sql += vbCrLf & "   )"
		sql += vbCrLf & "   )"
		sql += vbCrLf & "    AND NOT Exists (SELECT IdValuta FROM CambiaDirettoReport" & NomePc & ""
		sql += vbCrLf & "   WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "   AND IdValuta = P.IdValuta"
		sql += vbCrLf & "   AND IdValutaReport = PR.IdValutaReport"
		sql += vbCrLf & "   AND ("
		sql += vbCrLf & "   ((Inizio <= P.DataTransazione"
		sql += vbCrLf & "   AND Fine >= P.DataTransazione)"
		sql += vbCrLf & "   AND Pr.UseDDoc = 0 AND Pr.UseDReport = 0)"
		sql += vbCrLf & "   )"
		sql += vbCrLf & "   )"
		sql += vbCrLf & "  ORDER BY"
		sql += vbCrLf & "  PR.TitoloBreve"
		sql += vbCrLf & "  , CW.EN"
		sql += vbCrLf & "  , PR.UseDReport"
		sql += vbCrLf & "  , PR.UseDDoc"
		sql += vbCrLf & "  , P.DataTransazione"
		Apri_Cs()
		Dim dt As DataTable = New DataTable
		Command01 = cs.CreateCommand
		' Errors in the query or in binding jump to L6.
		On Error GoTo L6

		Command01.CommandText = sql
		StringaExportDataGrid2 = Command01.CommandText
		dt.Clear()
		dt.Load(Command01.ExecuteReader)
		Command01.Dispose()
		DataGridMissR.InitializeLifetimeService()

		Dim bs As BindingSource
		bs = New BindingSource(dt, Nothing)

		DataGridMissR.ReadOnly = False
		DataGridMissR.DataSource = bs

		' Force the programmatic filtering support:
		If DataGridMissR.DataSource IsNot Nothing Then
			For Each column As DataGridViewColumn In DataGridMissR.Columns
				' Every column, hidden ones included, gets the filter header cell and the same
				' small pixel-sized font.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next column
		End If

		DataGridMissR.AutoResizeColumns()
		DataGridMissR.AutoResizeRows()

		Cs_close(cs, Command01)

		DataGridMissR.ReadOnly = True
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				DataGridMissR.Columns(0).HeaderText = "Project"
				DataGridMissR.Columns(1).HeaderText = "Start Date"
				DataGridMissR.Columns(2).HeaderText = "Extension"
				DataGridMissR.Columns(3).HeaderText = "Report Locked"
				DataGridMissR.Columns(4).HeaderText = "Exchange Rate"
				DataGridMissR.Columns(5).HeaderText = "Currency"
				DataGridMissR.Columns(6).HeaderText = "Report Currency"
				DataGridMissR.Columns(7).HeaderText = "Use Report Date"
				DataGridMissR.Columns(8).HeaderText = "Use Doc Date"
				DataGridMissR.Columns(9).HeaderText = "Document Date"
				DataGridMissR.Columns(10).HeaderText = "Report Date"
				DataGridMissR.Columns(11).HeaderText = "Balance Sheet Date"
			Case "ES"
				DataGridMissR.Columns(0).HeaderText = "Proyecto"
				DataGridMissR.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMissR.Columns(2).HeaderText = "Extensión"
				DataGridMissR.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMissR.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMissR.Columns(5).HeaderText = "Divisa"
				DataGridMissR.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMissR.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMissR.Columns(8).HeaderText = "Usar fecha del doc."
				DataGridMissR.Columns(9).HeaderText = "Fecha del documento"
				DataGridMissR.Columns(10).HeaderText = "Fecha del informe"
				DataGridMissR.Columns(11).HeaderText = "Fecha del balance"
			Case "PO"
				DataGridMissR.Columns(0).HeaderText = "Proyecto"
				DataGridMissR.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMissR.Columns(2).HeaderText = "Extensión"
				DataGridMissR.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMissR.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMissR.Columns(5).HeaderText = "Divisa"
				DataGridMissR.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMissR.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMissR.Columns(8).HeaderText = "Usar fecha del documento"
				DataGridMissR.Columns(9).HeaderText = "Fecha del documento"
				DataGridMissR.Columns(10).HeaderText = "Fecha del informe"
				DataGridMissR.Columns(11).HeaderText = "Fecha del balance"
			Case "FR"
				DataGridMissR.Columns(0).HeaderText = "Projet"
				DataGridMissR.Columns(1).HeaderText = "Date de début"
				DataGridMissR.Columns(2).HeaderText = "Extension"
				DataGridMissR.Columns(3).HeaderText = "Rapport verrouillé"
				DataGridMissR.Columns(4).HeaderText = "Taux de change"
				DataGridMissR.Columns(5).HeaderText = "Devise"
				DataGridMissR.Columns(6).HeaderText = "Devise du rapport"
				DataGridMissR.Columns(7).HeaderText = "Utiliser la date du rapport"
				DataGridMissR.Columns(8).HeaderText = "Utiliser la date du document"
				DataGridMissR.Columns(9).HeaderText = "Date du document"
				DataGridMissR.Columns(10).HeaderText = "Date du rapport"
				DataGridMissR.Columns(11).HeaderText = "Date du bilan"
			Case Else
				DataGridMissR.Columns(0).HeaderText = "Progetto"
				DataGridMissR.Columns(1).HeaderText = "Data Inizio"
				DataGridMissR.Columns(2).HeaderText = "Estensione"
				DataGridMissR.Columns(3).HeaderText = "Report Locked"
				DataGridMissR.Columns(4).HeaderText = "Tipo di Cambio"
				DataGridMissR.Columns(5).HeaderText = "Valuta"
				DataGridMissR.Columns(6).HeaderText = "Valuta Report"
				DataGridMissR.Columns(7).HeaderText = "Usa Data Report"
				DataGridMissR.Columns(8).HeaderText = "Usa Data Doc"
				DataGridMissR.Columns(9).HeaderText = "Data Documento"
				DataGridMissR.Columns(10).HeaderText = "Data Report"
				DataGridMissR.Columns(11).HeaderText = "Data Bilancio"

		End Select
		' Column 12 (NumeroTransazione) gets its own width and stays visible; columns 13 to 15
		' (ID, IDSede, SezIva) are hidden by the loop below.
		DataGridMissR.Columns(0).Width = 140
		DataGridMissR.Columns(1).Width = 65
		DataGridMissR.Columns(2).Width = 65
		DataGridMissR.Columns(3).Width = 65
		DataGridMissR.Columns(4).Width = 130
		DataGridMissR.Columns(5).Width = 50
		DataGridMissR.Columns(6).Width = 50
		DataGridMissR.Columns(7).Width = 40
		DataGridMissR.Columns(8).Width = 40
		DataGridMissR.Columns(9).Width = 65
		DataGridMissR.Columns(10).Width = 65
		DataGridMissR.Columns(11).Width = 65
		DataGridMissR.Columns(12).Width = 65

		For i = 13 To DataGridMissR.Columns.Count - 1
			DataGridMissR.Columns(i).Visible = False
		Next
		On Error Resume Next

		' Same selection restore as RidimensionaMiss, this time on the report grid.
		DataGridMissR.Rows(0).Selected = False
		If Not IsNt((PosDgv1)) Then
			DataGridMissR.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
			DataGridMissR.Rows(DataGridMissR.FirstDisplayedScrollingRowIndex).Selected = False
			DataGridMissR.Rows(0).Selected = False
			DataGridMissR.Rows(CInt(PosDgv1)).Selected = True
		End If
		Exit Sub
' Shows the error, saves the SQL text and continues after the failing statement.
L6:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next
	End Sub
	''' <summary>
	''' Grouped form of RidimensionaMiss, with the same filter. GROUP BY on the project columns and
	''' the two currency descriptions gives one row per project and posting currency, without
	''' posting dates. Example: a project with ten uncovered postings in two currencies yields two
	''' rows. IDValutareport and IDWhat are added for DataGridMiss_DoubleClick.
	''' </summary>
	Private Sub RidimensionaMissGroup()
		On Error Resume Next
		sql = " SELECT        "
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , Pr.IdDateStart"
		sql += vbCrLf & " , Pr.IdDateProroga"
		sql += vbCrLf & " , Pr.DateReportLocked"
		sql += vbCrLf & " , CW." & Id_LinguaClient & " AS IT"
		sql += vbCrLf & " , V.descrizione as Val"
		sql += vbCrLf & " , V1.descrizione as ValRep"
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		sql += vbCrLf & " , Pr.ID"
		sql += vbCrLf & " , Pr.IDValutareport"
		sql += vbCrLf & " , Pr.IDWhat"
		sql += vbCrLf & " FROM "
		sql += vbCrLf & " partitadoppia AS P"
		sql += vbCrLf & " INNER JOIN progetti AS PR ON P.IdProgetto = PR.ID "
		sql += vbCrLf & " INNER JOIN valute AS V ON V.Id = P.IdValuta "
		sql += vbCrLf & " LEFT JOIN valute AS V1 ON V1.Id = PR.IdValutaReport"
		sql += vbCrLf & " INNER JOIN CambiWhat AS CW ON PR.IdWhat = CW.ID"
		sql += vbCrLf & " WHERE"
		sql += vbCrLf & " DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		' The posting currency must differ from 1001; the three NOT EXISTS clauses test the same
		' flag-selected dates as the detailed query.
		sql += vbCrLf & " AND NOT P.IdValuta = 1001"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDiretto" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.DataFattura"
		sql += vbCrLf & "  AND Fine >= P.DataFattura)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 1)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDiretto" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.Datareport"
		sql += vbCrLf & "  AND Fine >= P.Datareport)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 0 AND Pr.UseDReport = 1)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDiretto" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.DataTransazione"
		sql += vbCrLf & "  AND Fine >= P.DataTransazione)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 0 AND Pr.UseDReport = 0)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		' Every non-aggregated selected column has to appear in GROUP BY, including the language
		' column built from Id_LinguaClient.
		sql += vbCrLf & " GROUP BY"
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , Pr.IdDateStart"
		sql += vbCrLf & " , Pr.IdDateProroga"
		sql += vbCrLf & " , Pr.DateReportLocked"
		sql += vbCrLf & " , CW." & Id_LinguaClient
		sql += vbCrLf & " , V.descrizione "
		sql += vbCrLf & " , V1.descrizione "
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		sql += vbCrLf & " , Pr.ID"
		sql += vbCrLf & " , Pr.IDValutareport"
		sql += vbCrLf & " , Pr.IDWhat"
		sql += vbCrLf & " ORDER BY"
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , CW." & Id_LinguaClient
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		Apri_Cs()
		Dim dt As DataTable = New DataTable
		Command = cs.CreateCommand
		On Error GoTo L5

		Command.CommandText = sql

		StringaExportDataGrid2 = Command.CommandText
		dt.Clear()
		dt.Load(Command.ExecuteReader)
		Command.Dispose()
		DataGridMiss.InitializeLifetimeService()

		Dim bs As BindingSource
		bs = New BindingSource(dt, Nothing)

		DataGridMiss.ReadOnly = False
		DataGridMiss.DataSource = bs

		' Force the programmatic filtering support:
		If DataGridMiss.DataSource IsNot Nothing Then
			For Each column As DataGridViewColumn In DataGridMiss.Columns
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next column
		End If

		DataGridMiss.AutoResizeColumns()
		DataGridMiss.AutoResizeRows()

		Cs_close(cs, Command)

		DataGridMiss.ReadOnly = True
		On Error Resume Next
		' Only nine headers are set because the grouped query has no date or posting columns;
		' indices 0 to 8 follow the SELECT order.
		Select Case Id_LinguaClient
			Case "EN"
				DataGridMiss.Columns(0).HeaderText = "Project"
				DataGridMiss.Columns(1).HeaderText = "Start Date"
				DataGridMiss.Columns(2).HeaderText = "Extension"
				DataGridMiss.Columns(3).HeaderText = "Report Locked"
				DataGridMiss.Columns(4).HeaderText = "Exchange Rate"
				DataGridMiss.Columns(5).HeaderText = "Currency"
				DataGridMiss.Columns(6).HeaderText = "Report Currency"
				DataGridMiss.Columns(7).HeaderText = "Use Report Date"
				DataGridMiss.Columns(8).HeaderText = "Use Doc Date"
			Case "ES"
				DataGridMiss.Columns(0).HeaderText = "Proyecto"
				DataGridMiss.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMiss.Columns(2).HeaderText = "Extensión"
				DataGridMiss.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMiss.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMiss.Columns(5).HeaderText = "Divisa"
				DataGridMiss.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMiss.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMiss.Columns(8).HeaderText = "Usar fecha del doc."
			Case "PO"
				DataGridMiss.Columns(0).HeaderText = "Proyecto"
				DataGridMiss.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMiss.Columns(2).HeaderText = "Extensión"
				DataGridMiss.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMiss.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMiss.Columns(5).HeaderText = "Divisa"
				DataGridMiss.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMiss.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMiss.Columns(8).HeaderText = "Usar fecha del documento"
			Case "FR"
				DataGridMiss.Columns(0).HeaderText = "Projet"
				DataGridMiss.Columns(1).HeaderText = "Date de début"
				DataGridMiss.Columns(2).HeaderText = "Extension"
				DataGridMiss.Columns(3).HeaderText = "Rapport verrouillé"
				DataGridMiss.Columns(4).HeaderText = "Taux de change"
				DataGridMiss.Columns(5).HeaderText = "Devise"
				DataGridMiss.Columns(6).HeaderText = "Devise du rapport"
				DataGridMiss.Columns(7).HeaderText = "Utiliser la date du rapport"
				DataGridMiss.Columns(8).HeaderText = "Utiliser la date du document"
			Case Else
				DataGridMiss.Columns(0).HeaderText = "Progetto"
				DataGridMiss.Columns(1).HeaderText = "Data Inizio"
				DataGridMiss.Columns(2).HeaderText = "Estensione"
				DataGridMiss.Columns(3).HeaderText = "Report Locked"
				DataGridMiss.Columns(4).HeaderText = "Tipo di Cambio"
				DataGridMiss.Columns(5).HeaderText = "Valuta"
				DataGridMiss.Columns(6).HeaderText = "Valuta Report"
				DataGridMiss.Columns(7).HeaderText = "Usa Data Report"
				DataGridMiss.Columns(8).HeaderText = "Usa Data Doc"
		End Select
		DataGridMiss.Columns(0).Width = 150
		DataGridMiss.Columns(1).Width = 70
		DataGridMiss.Columns(2).Width = 70
		DataGridMiss.Columns(3).Width = 70
		DataGridMiss.Columns(4).Width = 150
		DataGridMiss.Columns(5).Width = 50
		DataGridMiss.Columns(6).Width = 50
		DataGridMiss.Columns(7).Width = 40
		DataGridMiss.Columns(8).Width = 40

		' Indices 9 to 11 (ID, IDValutareport, IDWhat) are hidden; the double-click and Ctrl+P
		' handlers read them by name.
		For i = 9 To DataGridMiss.Columns.Count - 1
			DataGridMiss.Columns(i).Visible = False
		Next
		On Error Resume Next

		DataGridMiss.Rows(0).Selected = False
		If Not IsNt((PosDgv1)) Then
			DataGridMiss.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
			DataGridMiss.Rows(DataGridMiss.FirstDisplayedScrollingRowIndex).Selected = False
			DataGridMiss.Rows(0).Selected = False
			DataGridMiss.Rows(CInt(PosDgv1)).Selected = True
		End If
		Exit Sub
L5:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next
	End Sub
	''' <summary>
	''' Grouped form of the report list: one row per project and posting currency among open-year
	''' postings whose currency differs from IdValutaReport and which have no covering
	''' CambiaDirettoReport plus NomePc row. Here the subqueries match only project and posting
	''' currency, not IdValutaReport, so any covering row for that pair counts.
	''' </summary>
	Private Sub RidimensionaMissReportGroup()
		On Error Resume Next
		On Error GoTo L5
		sql = " SELECT        "
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , Pr.IdDateStart"
		sql += vbCrLf & " , Pr.IdDateProroga"
		sql += vbCrLf & " , Pr.DateReportLocked"
		' The language column is not aliased here, so grid column 4 carries the language code as
		' its data name; the header text set below is what users see.
		sql += vbCrLf & " , CW." & Id_LinguaClient

		sql += vbCrLf & " , V.descrizione as Val"
		sql += vbCrLf & " , V1.descrizione as ValRep"
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		sql += vbCrLf & " , Pr.ID"
		sql += vbCrLf & " , Pr.IDValutareport"
		sql += vbCrLf & " , Pr.IDWhat"
		sql += vbCrLf & " FROM "
		sql += vbCrLf & " partitadoppia AS P"
		sql += vbCrLf & " INNER JOIN progetti AS PR ON P.IdProgetto = PR.ID "
		sql += vbCrLf & " INNER JOIN valute AS V ON V.Id = P.IdValuta "
		sql += vbCrLf & " LEFT JOIN valute AS V1 ON V1.Id = PR.IdValutaReport"
		sql += vbCrLf & " INNER JOIN CambiWhat AS CW ON PR.IdWhat = CW.ID"
		sql += vbCrLf & " WHERE"
		sql += vbCrLf & " P.DataTransazione > " & StringaData(Id_DataBilancio)
		If Not IsNt(C_Sede) Then
			sql += vbCrLf & "  AND IdSedeCompetenza = " & C_Sede
		End If
		' As in the detailed report query, a Null IdValutaReport makes this test unknown, so those
		' projects are not listed.
		sql += vbCrLf & " AND NOT P.IdValuta = PR.IdValutaReport"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDirettoReport" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.DataFattura"
		sql += vbCrLf & "  AND Fine >= P.DataFattura)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 1)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  AND NOT Exists (SELECT IdValuta FROM CambiaDirettoReport" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.Datareport"
		sql += vbCrLf & "  AND Fine >= P.Datareport)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 0 AND Pr.UseDReport = 1)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "   AND NOT Exists (SELECT IdValuta FROM CambiaDirettoReport" & NomePc & ""
		sql += vbCrLf & "  WHERE IdProgetto = P.Idprogetto"
		sql += vbCrLf & "  AND IdValuta = P.IdValuta"
		sql += vbCrLf & "  AND ("
		sql += vbCrLf & "  ((Inizio <= P.DataTransazione"
		sql += vbCrLf & "  AND Fine >= P.DataTransazione)"
		sql += vbCrLf & "  AND Pr.UseDDoc = 0 AND Pr.UseDReport = 0)"
		sql += vbCrLf & "  )"
		sql += vbCrLf & "  )"
		sql += vbCrLf & " GROUP BY"
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , Pr.IdDateStart"
		sql += vbCrLf & " , Pr.IdDateProroga"
		sql += vbCrLf & " , Pr.DateReportLocked"
		sql += vbCrLf & " , CW." & Id_LinguaClient
		sql += vbCrLf & " , V.descrizione "
		sql += vbCrLf & " , V1.descrizione "

		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		sql += vbCrLf & " , Pr.ID"
		sql += vbCrLf & " , Pr.IDValutareport"
		sql += vbCrLf & " , Pr.IDWhat"
		sql += vbCrLf & " ORDER BY"
		sql += vbCrLf & " PR.TitoloBreve"
		sql += vbCrLf & " , CW." & Id_LinguaClient
		sql += vbCrLf & " , PR.UseDReport"
		sql += vbCrLf & " , PR.UseDDoc"
		Apri_Cs()
		Dim dt As DataTable = New DataTable
		Command01 = cs.CreateCommand
		' On Error GoTo L5 is already set at the top of the method, so any failure while building
		' or binding goes to L5.
		On Error GoTo L5

		Command01.CommandText = sql

		StringaExportDataGrid2 = Command01.CommandText
		dt.Clear()

		dt.Load(Command01.ExecuteReader)
		Command01.Dispose()

		DataGridMissR.InitializeLifetimeService()

		Dim bs As BindingSource
		bs = New BindingSource(dt, Nothing)

		DataGridMissR.ReadOnly = False
		DataGridMissR.DataSource = bs

		' Force the programmatic filtering support:
		If DataGridMissR.DataSource IsNot Nothing Then
			For Each column As DataGridViewColumn In DataGridMissR.Columns
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next column
		End If

		DataGridMissR.AutoResizeColumns()
		DataGridMissR.AutoResizeRows()

		Cs_close(cs, Command01)

		DataGridMissR.ReadOnly = True
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				DataGridMissR.Columns(0).HeaderText = "Project"
				DataGridMissR.Columns(1).HeaderText = "Start Date"
				DataGridMissR.Columns(2).HeaderText = "Extension"
				DataGridMissR.Columns(3).HeaderText = "Report Locked"
				DataGridMissR.Columns(4).HeaderText = "Exchange Rate"
				DataGridMissR.Columns(5).HeaderText = "Currency"
				DataGridMissR.Columns(6).HeaderText = "Report Currency"
				DataGridMissR.Columns(7).HeaderText = "Use Report Date"
				DataGridMissR.Columns(8).HeaderText = "Use Doc Date"
			Case "ES"
				DataGridMissR.Columns(0).HeaderText = "Proyecto"
				DataGridMissR.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMissR.Columns(2).HeaderText = "Extensión"
				DataGridMissR.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMissR.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMissR.Columns(5).HeaderText = "Divisa"
				DataGridMissR.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMissR.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMissR.Columns(8).HeaderText = "Usar fecha del doc."
			Case "PO"
				DataGridMissR.Columns(0).HeaderText = "Proyecto"
				DataGridMissR.Columns(1).HeaderText = "Fecha de inicio"
				DataGridMissR.Columns(2).HeaderText = "Extensión"
				DataGridMissR.Columns(3).HeaderText = "Informe bloqueado"
				DataGridMissR.Columns(4).HeaderText = "Tipos de cambio"
				DataGridMissR.Columns(5).HeaderText = "Divisa"
				DataGridMissR.Columns(6).HeaderText = "Moneda para el informe"
				DataGridMissR.Columns(7).HeaderText = "Usar fecha del informe"
				DataGridMissR.Columns(8).HeaderText = "Usar fecha del documento"
			Case "FR"
				DataGridMissR.Columns(0).HeaderText = "Projet"
				DataGridMissR.Columns(1).HeaderText = "Date de début"
				DataGridMissR.Columns(2).HeaderText = "Extension"
				DataGridMissR.Columns(3).HeaderText = "Rapport verrouillé"
				DataGridMissR.Columns(4).HeaderText = "Taux de change"
				DataGridMissR.Columns(5).HeaderText = "Devise"
				DataGridMissR.Columns(6).HeaderText = "Devise du rapport"
				DataGridMissR.Columns(7).HeaderText = "Utiliser la date du rapport"
				DataGridMissR.Columns(8).HeaderText = "Utiliser la date du document"
			Case Else
				DataGridMissR.Columns(0).HeaderText = "Progetto"
				DataGridMissR.Columns(1).HeaderText = "Data Inizio"
				DataGridMissR.Columns(2).HeaderText = "Estensione"
				DataGridMissR.Columns(3).HeaderText = "Report Locked"
				DataGridMissR.Columns(4).HeaderText = "Tipo di Cambio"
				DataGridMissR.Columns(5).HeaderText = "Valuta"
				DataGridMissR.Columns(6).HeaderText = "Valuta Report"
				DataGridMissR.Columns(7).HeaderText = "Usa Data Report"
				DataGridMissR.Columns(8).HeaderText = "Usa Data Doc"
		End Select
		DataGridMissR.Columns(0).Width = 150
		DataGridMissR.Columns(1).Width = 70
		DataGridMissR.Columns(2).Width = 70
		DataGridMissR.Columns(3).Width = 70
		DataGridMissR.Columns(4).Width = 150
		DataGridMissR.Columns(5).Width = 50
		DataGridMissR.Columns(6).Width = 50
		DataGridMissR.Columns(7).Width = 40
		DataGridMissR.Columns(8).Width = 40

		' Indices 9 to 11 (ID, IDValutareport, IDWhat) are hidden; DataGridMissR_DoubleClick reads
		' them by name in grouped mode.
		For i = 9 To DataGridMissR.Columns.Count - 1
			DataGridMissR.Columns(i).Visible = False
		Next
		On Error Resume Next

		' Restores the scroll position and selection saved by the last double-click or key event
		' on either grid.
		DataGridMissR.Rows(0).Selected = False
		If Not IsNt((PosDgv1)) Then
			DataGridMissR.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
			DataGridMissR.Rows(DataGridMissR.FirstDisplayedScrollingRowIndex).Selected = False
			DataGridMissR.Rows(0).Selected = False
			DataGridMissR.Rows(CInt(PosDgv1)).Selected = True
		End If
		Exit Sub
' Shows the error, writes the SQL through SalvaInTxtComando and resumes after the failing
' statement.
L5:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next
	End Sub
End Class
