' Computes exchange-rate differences for ledger rows in a chosen date range, optionally narrowed
' to one project and one site. On activation, when Ripeti is set, it fills the project list and a
' grid of currencies with no cambiinfoeuro rate on the end date. DCCommand1_Click checks that a
' rate exists for the end date. It then rebuilds PartitaDoppiaDiffCambi from summed partitadoppia
' rows, runs AggiornaValori, applies the chosen rate routine, and computes DiffCambioInforEuro.
' Finally it passes the dates to DifferenzeCambiRegistra and hides itself. Every step shares
' module-level state: sql, cn, rrcd0, Id_Progetto, Id_sede and Ripeti.
Imports System.Data.SqlClient
Friend Class CalcolaDiffCambi
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Replaced by cs.CreateCommand on each DCRidimensiona call and disposed after the reader is
	''' loaded.
	''' </summary>
	Dim Command As New SqlCommand
	Dim valida As Boolean
	''' <summary>
	''' Receives the text of the last grid query run by DCRidimensiona.
	''' </summary>
	Dim StringaExportDCDataGrid1 As String
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
	''' <summary>
	''' Activated fires every time the form regains focus. Ripeti is cleared first, so the reload
	''' runs once per showing. This form sets Ripeti again just before hiding itself after a
	''' successful run.
	''' </summary>
	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		If Ripeti = True Then
			Ripeti = False
			CaricaDcProgettiL()
			DCRidimensiona()
			DataInizio.Focus()

		End If
	End Sub

	''' <summary>
	''' Translation runs before On Error Resume Next, so its own handler covers it. The project and
	''' site filters are reset to 0 so a new instance starts from them.
	''' </summary>
	Private Sub CalcolaDiffCambi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormCalcolaDiffCambi()
		On Error Resume Next
		ApriDbSede.Errore = True
		Id_Progetto = 0
		Id_sede = 0
		' When V_vellalor is set, the official-rate option is preselected instead of InforEuro.
		If V_vellalor = True Then
			Option4.Checked = True
		End If
	End Sub
	
	''' <summary>
	''' Clearing Id_Progetto here stops the shared project filter from carrying over to the next use
	''' of it.
	''' </summary>
	Private Sub CalcolaDiffCambi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Id_Progetto = 0
		Back_Form()
	End Sub
	''' <summary>
	''' Runs the whole calculation, with a separate error label for each stage, so a failure is
	''' reported and the remaining stages are skipped.
	''' </summary>
	Private Sub DCCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand1.Click
		ApriDbSede.Errore = True
		' Both dates must be filled and parse as dates. Otherwise focus moves to the bad field and
		' nothing touches the database.
		If IsNothing.IsNt(DataInizio.Text) Or IsDate(DataInizio.Text) = False Then
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
			DataFine.Focus()
			Exit Sub
		End If
		On Error Resume Next
		Close_rrcd()
		' Looks for a rate row whose inizio equals the end date. If none exists, the user chooses:
		' No stops the run, Yes continues without the rate.
		If Option1.Checked Then
			sql = "select inizio as Datareport " _
			& "from cambiinfoeuro " _
			& vbCrLf & " where " _
			& vbCrLf & " inizio = " & StringaData(DataFine.Text)
			rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd0.EOF Then
				If MsgBox(S_InfoRateMissing, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
					rrcd0.Close()
					Exit Sub
				End If
			End If
			rrcd0.Close()

		End If
		' Same end-date check as above, against the cambiUIC table, for the other rate option.
		If Option4.Checked Then
			sql = "select inizio as Datareport " _
			& "from cambiUIC " _
			& vbCrLf & " where " _
			& vbCrLf & " inizio = " & StringaData(DataFine.Text)
			rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd0.EOF Then
				If MsgBox(S_InfoRateMissing, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
					rrcd0.Close()
					Exit Sub
				End If
			End If
			rrcd0.Close()

		End If

		' Session options are sent as their own batch before any data statement. A failure here
		' goes to L4, which shows the message and resumes, so the run continues.
		On Error GoTo L4
		sql = " Begin TRANSACTION"
		sql = sql & " SET QUOTED_IDENTIFIER ON"
		sql = sql & " SET ARITHABORT ON"
		sql = sql & " SET NUMERIC_ROUNDABORT OFF"
		sql = sql & " SET CONCAT_NULL_YIELDS_NULL ON"
		sql = sql & " SET ANSI_NULLS ON"
		sql = sql & " SET ANSI_PADDING ON"
		sql = sql & " SET ANSI_WARNINGS ON"
		sql = sql & " Commit"
		cn.Execute(sql)
		' Clears earlier results for the range, narrowed to the project when one is selected.
		' Id_sede is not applied to this delete, although the insert below filters on it.
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = "Begin TRANSACTION"
			sql = sql & " delete from PartitaDoppiaDiffCambi where "
			sql = sql & " datatransazione between "
			sql = sql & StringaData(DataInizio.Text)
			sql = sql & " and"
			sql = sql & StringaData(DataFine.Text)
			If IsNothing.IsNt(Id_Progetto) = False Then
				sql = sql & " and  idprogettorendiconto=" & Id_Progetto
			End If
			sql = sql & " Commit"
		Else
			sql = "Begin TRANSACTION"
			sql = sql & " delete from PartitaDoppiaDiffCambi where "
			sql = sql & " datatransazione between "
			sql = sql & StringaData(DataInizio.Text)
			sql = sql & " and"
			sql = sql & StringaData(DataFine.Text)
			sql = sql & " Commit"
		End If
		On Error GoTo L3
L0:
		cn.Execute(sql)
		' Inserts one summary row per group of account, contact, currency, project, reporting
		' project, group, site and optional badge. Fixed values: NumeroTransazione -1, both dates
		' set to the end date, Id_SedeGlobale as IdSede, flags 0 and TassoCambio 1. Example: two
		' rows in one group with deposits 100 and 50 and withdrawals 0 and 30 become one row with
		' ImportoDepositi 150 and ImportoPrelievi 30.
		sql = " INSERT INTO "
		sql = sql & " Partitadoppiadiffcambi"
		sql = sql & " ("
		sql = sql & "  NumeroTransazione, "
		sql = sql & "  DataTransazione,"
		sql = sql & "  IDConto, "
		sql = sql & "  IDContatto, "
		sql = sql & "  IdValuta, "
		sql = sql & "  ImportoDepositi,"
		sql = sql & "  ImportoPrelievi,"
		sql = sql & "  Description,"
		sql = sql & "  EuroDepositi, "
		sql = sql & "  EuroPrelievi,"
		sql = sql & "  IdProgetto,"
		sql = sql & "  DataReport, "
		sql = sql & "  IdSede,"
		sql = sql & "  Spunta,"
		sql = sql & "  Correzione,"
		sql = sql & "  Definito,"
		sql = sql & "  idprogettorendiconto, "
		sql = sql & "  idgruppo,"
		sql = sql & "  TassoCambio,"
		sql = sql & "  IdSedeCompetenza,"
		sql = sql & "  IdSedeAmm"
		' F_UsaBadge(0) is tested separately for the column list, the select and the group by. The
		' three must agree, or the column counts will not match.
		If F_UsaBadge(0) Then
			sql = sql & ", badge "
		End If
		sql = sql & " )"
		sql = sql & " SELECT "
		sql = sql & "  -1, "
		sql = sql & StringaData(DataFine.Text) & ","
		sql = sql & "  IDConto, "
		sql = sql & "  IDContatto, "
		sql = sql & "  IdValuta, "
		sql = sql & "  Sum(ImportoDepositi) as ImportoDepositi,"
		sql = sql & "  sum(ImportoPrelievi) as ImportoPrelievi,"
		sql = sql & "  'Riepilogo Saldi in Valuta',"
		sql = sql & "  Sum(EuroDepositi) as EuroDepositi,"
		sql = sql & "  sum(EuroPrelievi) as EuroPrelievi,"
		sql = sql & "  IdProgetto,"
		sql = sql & StringaData(DataFine.Text) & " , "
		sql = sql & Id_SedeGlobale & "  ,"
		sql = sql & "  0, "
		sql = sql & "  0, "
		sql = sql & "  0, "
		sql = sql & "  idprogettorendiconto, "
		sql = sql & "  idgruppo,"
		sql = sql & "  1,"
		sql = sql & "  IdSedeCompetenza,"
		sql = sql & "  IdSedeAmm"
		If F_UsaBadge(0) Then
			sql = sql & ", badge "
		End If
		sql = sql & " FROM partitadoppia "
		sql = sql & " where "
		sql = sql & " DataTransazione between "
		sql = sql & StringaData(DataInizio.Text)
		sql = sql & " and "
		sql = sql & StringaData(DataFine.Text)
		' Only rows with idValuta above 1001 count. Their group must have idmacro 2 or 3, and the
		' accounts returned by F_ContoInvii and F_ContoTransfers are excluded.
		sql = sql & " and idValuta > 1001"
		If IsNothing.IsNt(Id_sede) = False Then
			sql = sql & " and"
			sql = sql & " idsedecompetenza=" & Id_sede
		End If
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & " and"
			sql = sql & " idprogettorendiconto=" & Id_Progetto
		End If
		sql = sql & " and exists (select idgruppo from gruppicoge G where g.idgruppo = partitadoppia.idgruppo and g.idmacro between 2 and 3)"
		sql = sql & " and not idconto = " & F_ContoInvii() & "  and not idconto = " & F_ContoTransfers()

		sql = sql & "  GROUP BY "
		sql = sql & "  IDConto, "
		sql = sql & "  IDContatto, "
		sql = sql & "  IdValuta, "
		sql = sql & "  IdProgetto,"
		sql = sql & "  idprogettorendiconto, "
		sql = sql & "  idgruppo,"
		sql = sql & "  IdSedeCompetenza,"
		sql = sql & "  IdSedeAmm"
		If F_UsaBadge(0) Then
			sql = sql & ", badge "
		End If
		On Error GoTo L2
L1:
		cn.Execute(sql)
		' Must run after the insert, because it flags and fills the rows just created.
		Call AggiornaValori()
		' Only rows in the range, and of the project when one is chosen, are reset.
		sql = "UPDATE  Partitadoppiadiffcambi Set EuroDepositiInforEuro=0, EuroPrelieviInforEuro=0, DiffCambioInforEuro =0 "
		sql = sql & vbCrLf & " where datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & vbCrLf & " and idprogettorendiconto = " & Id_Progetto
		End If
		EseguiSqlComm(sql)
		' The rate routine matches the selected option. The text dates are converted to Date
		' before the call.
		If Option4.Checked = True Then
			Dim DataInizioCon As Date = CDate(DataInizio.Text)
			Dim DataFineCon As Date = CDate(DataFine.Text)
			Applica_UICDCT(DataInizioCon, DataFineCon, 0, 0)
		End If
		If Option1.Checked = True Then
			Dim DataInizioCon As Date = CDate(DataInizio.Text)
			Dim DataFineCon As Date = CDate(DataFine.Text)
			Applica_InforEuroDCT(DataInizioCon, DataFineCon, 0, 0)
		End If
		' The difference is zeroed and nulls in the rate-converted columns are set to 0, so the
		' subtraction below cannot yield null. The two null fixes carry no filter and apply to the
		' whole table.
		sql = "Update Partitadoppiadiffcambi set DiffCambioInforEuro = 0"
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & vbCrLf & " where idprogettorendiconto=" & Id_Progetto
		End If
		EseguiSqlComm(sql)
		sql = "Update Partitadoppiadiffcambi set EuroDepositiInforEuro= 0 where EuroDepositiInforEuro is null"
		EseguiSqlComm(sql)
		sql = "Update Partitadoppiadiffcambi set EuroPrelieviInforEuro= 0 where EuroPrelieviInforEuro is null"
		EseguiSqlComm(sql)
		' DiffCambioInforEuro is the rate-converted net minus the booked net. Example: 120-20
		' against 110-15 gives 100-95 = 5. Only the project filter applies here, not the date
		' range.
		sql = "Update Partitadoppiadiffcambi set Seleziona =0, " & " DiffCambioInforEuro = (EuroDepositiInforEuro-EuroPrelieviInforEuro)-(EuroDepositi-EuroPrelievi)"
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & vbCrLf & " where idprogettorendiconto=" & Id_Progetto
		End If
		EseguiSqlComm(sql)
		' Reaching this point means no stage jumped to an error label, so Errore is cleared to
		' mark success.
		ProgressBar1.Visible = False
		Cursor = System.Windows.Forms.Cursors.Default
		ApriDbSede.Errore = False
		Close_rrcd()

		On Error Resume Next
		' Hiding rather than closing keeps Id_Progetto, which FormClosed would clear. Setting
		' Ripeti makes the next activation reload the lists.
		If ApriDbSede.Errore = False Then
			ReplForm("DifferenzeCambiRegistra")
			DifferenzeCambiRegistra.DataInizio.Text = DataInizio.Text
			DifferenzeCambiRegistra.DataFine.Text = DataFine.Text
			Ripeti = True
			Me.Hide()
		End If
		Exit Sub

' The L2 and L3 handlers report and exit. The progress bar, the cursor and Errore = True are left
' as they were, and the registration form is not opened.
L2:
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub

L3:
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub

' Resume Next lets the run continue after a failed options batch.
L4:
		MsgBox(Err.Description)
		Resume Next
	End Sub
	''' <summary>
	''' Prepares the rebuilt rows in a fixed order. EuroCont is set across the whole table. Definito
	''' is reset in range, then set to -1 for the two exchange-difference accounts. The two copies
	''' that follow select on Definito = -1, so they depend on that flag. Each stage has its own
	''' handler, which reports the error and returns to the caller, and the caller continues.
	''' </summary>
	Private Sub AggiornaValori()
L0:
		On Error GoTo L4
		' No filter here, so every row in the table gets EuroCont = EuroDepositi - EuroPrelievi.
		sql = "update PartitaDoppiaDiffCambi set EuroCont = eurodepositi-europrelievi"
		cn.Execute(sql)
		sql = "update PartitaDoppiaDiffCambi set definito = 0 "
		sql = sql & " where "
		sql = sql & " DataTransazione between "
		sql = sql & StringaData(DataInizio.Text)
		sql = sql & " and "
		sql = sql & StringaData(DataFine.Text)
		sql = sql & " and idValuta > 1001"
		If IsNothing.IsNt(Id_sede) = False Then
			sql = sql & " and"
			sql = sql & " idsedecompetenza=" & Id_sede
		End If
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & " and"
			sql = sql & " idprogettorendiconto=" & Id_Progetto
		End If
		cn.Execute(sql)
		' Flags only the accounts returned by Id_contoDiffCambioA and Id_contoDiffCambioP, within
		' the same range, currency, site and project filters.
		sql = "update PartitaDoppiaDiffCambi set definito = -1 where "
		sql = sql & " (idconto =" & Id_contoDiffCambioA()
		sql = sql & " or "
		sql = sql & " idconto =" & Id_contoDiffCambioP()
		sql = sql & ") "
		sql = sql & " and "
		sql = sql & " DataTransazione between "
		sql = sql & StringaData(DataInizio.Text)
		sql = sql & " and "
		sql = sql & StringaData(DataFine.Text)
		sql = sql & " and idValuta > 1001"
		If IsNothing.IsNt(Id_sede) = False Then
			sql = sql & " and"
			sql = sql & " idsedecompetenza=" & Id_sede
		End If
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & " and"
			sql = sql & " idprogettorendiconto=" & Id_Progetto
		End If
		cn.Execute(sql)

L1:
		On Error GoTo L5
		' For flagged rows the booked euro amounts are copied into the Uic columns.
		sql = "update PartitaDoppiaDiffCambi set"
		sql = sql & " europrelieviUic = europrelievi,"
		sql = sql & " eurodepositiUic = eurodepositi"
		sql = sql & " where "
		sql = sql & " (Definito =-1) "
		sql = sql & " and "
		sql = sql & " DataTransazione between "
		sql = sql & StringaData(DataInizio.Text)
		sql = sql & " and "
		sql = sql & StringaData(DataFine.Text)
		sql = sql & " and idValuta > 1001"
		If IsNothing.IsNt(Id_sede) = False Then
			sql = sql & " and"
			sql = sql & " idsedecompetenza=" & Id_sede
		End If
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & " and"
			sql = sql & " idprogettorendiconto=" & Id_Progetto
		End If
		cn.Execute(sql)

L2:
		On Error GoTo L6
		' Flagged rows report their booked net euro amount.
		sql = "update PartitaDoppiaDiffCambi set Euroreport = eurodepositi-europrelievi "
		sql = sql & " where definito = -1 "
		sql = sql & " and "
		sql = sql & " DataTransazione between "
		sql = sql & StringaData(DataInizio.Text)
		sql = sql & " and "
		sql = sql & StringaData(DataFine.Text)
		sql = sql & " and idValuta > 1001"
		If IsNothing.IsNt(Id_sede) = False Then
			sql = sql & " and"
			sql = sql & " idsedecompetenza=" & Id_sede
		End If
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & " and"
			sql = sql & " idprogettorendiconto=" & Id_Progetto
		End If
		cn.Execute(sql)

L3:
		On Error GoTo L7
		' No date range applies here. Any row with both currency amounts zero has Euroreport set
		' to 0, within the site and project filters.
		sql = "update PartitaDoppiaDiffCambi set Euroreport = 0 where importodepositi=0 and importoprelievi =0 "
		If IsNothing.IsNt(Id_sede) = False Then
			sql = sql & " and"
			sql = sql & " idsedecompetenza=" & Id_sede
		End If
		If IsNothing.IsNt(Id_Progetto) = False Then
			sql = sql & " and idprogettorendiconto = " & Id_Progetto
		End If
		cn.Execute(sql)
		Exit Sub

L4:
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
L5:
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
L6:
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
L7:
		MsgBox(Err.Number & " " & Err.Description)
		Err.Clear()
		Exit Sub
	End Sub
	''' <summary>
	''' Fills the grid with one row per currency in PartitaDoppiaDiffCambi. When both dates are
	''' filled, only currencies with rows in the range and no CambiInfoEuro row for the end date are
	''' listed. This holds whichever rate option is selected.
	''' </summary>
	Private Sub DCRidimensiona()
		Dim daTable As DataTable

		Dim bSource As BindingSource


		On Error Resume Next


		sql = "SELECT     "
		sql += vbCrLf & " D.IdValuta, "
		sql += vbCrLf & " V.Descrizione"
		sql += vbCrLf & " FROM         "
		sql += vbCrLf & " PartitaDoppiaDiffCambi AS D "
		sql += vbCrLf & " LEFT OUTER JOIN "
		sql += " valute AS V ON D.IdValuta = V.Id"

		If IsNothing.IsNt(DataInizio.Text) = False And IsNothing.IsNt(DataFine.Text) = False Then
			sql += vbCrLf & " WHERE     "
			sql += vbCrLf & " D.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text)) & " AND " & StringaData(CDate(DataFine.Text))
			sql += vbCrLf & " AND"
			sql += vbCrLf & "       (NOT EXISTS"
			sql += vbCrLf & "           (SELECT     IsoValuta"
			sql += vbCrLf & "           FROM    CambiInfoEuro AS CC"
			sql += vbCrLf & "           WHERE      (IsoValuta = V.Descrizione) AND (Inizio = " & StringaData(CDate(DataFine.Text)) & ")))"
		End If
		sql += vbCrLf & " GROUP BY D.IdValuta, V.Descrizione"

		' Opens the separate cs connection, which Cs_close releases once the grid is bound.
		Call Apri_Cs()

		daTable = New DataTable
		Command = cs.CreateCommand
		Command.CommandText = sql
		StringaExportDCDataGrid1 = Command.CommandText
		daTable.Clear()
		daTable.Load(Command.ExecuteReader)
		Command.Dispose()
		DCDataGrid1.InitializeLifetimeService()
		bSource = New BindingSource()
		DCDataGrid1.ReadOnly = False

		bSource.DataSource = daTable

		DCDataGrid1.DataSource = bSource
		' Each column gets an auto-filter header cell and a fixed pixel font. The grid is writable
		' during binding and made read-only afterwards.
		If DCDataGrid1.DataSource IsNot Nothing Then
			For Each col As DataGridViewColumn In DCDataGrid1.Columns
				col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
				col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
			Next col
		End If
		DCDataGrid1.RowTemplate.Height = 19
		Call Cs_close(cs, Command)
		DCDataGrid1.ReadOnly = True
		On Error Resume Next
		' Column 0 holds IdValuta and is hidden, so only the currency description shows.
		DCDataGrid1.Columns(0).Visible = False
		DCDataGrid1.Columns(1).Width = 80
	End Sub
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Selecting all text makes the next keystroke replace the whole date.
	''' </summary>
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
		With Datafine
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' On Enter, Formatta_data normalises Val_Data and sets valida. An invalid date stays selected
	''' in the field. A valid one is written back and stored in DateContab(1), the grid and project
	''' list are refreshed, and focus moves to the run button.
	''' </summary>
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True

			If IsNothing.IsNt(Datafine.Text) = False Then
				Val_Data = Datafine.Text
				Formatta_data(Val_Data, valida)
				If valida = False Then
					With Datafine
						.Select(0, Len(.Text))
					End With
					Datafine.Focus()
				Else
					Datafine.Text = Val_Data

					DateContab(1) = CDate(Datafine.Text)
					DCRidimensiona()
					CaricaDcProgettiL()
					DCCommand1.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
		With Datainizio
			.Select(0, Len(.Text))
		End With

	End Sub

	''' <summary>
	''' Same validation for the start date. It stores DateContab(0) and moves to the end date
	''' without reloading, because both lists need both dates.
	''' </summary>
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True

			If IsNothing.IsNt(Datainizio.Text) = False Then
				Val_Data = Datainizio.Text
				Formatta_data(Val_Data, valida)
				If valida = False Then
					With Datainizio
						.Select(0, Len(.Text))
					End With
					Datainizio.Focus()
				Else
					Datainizio.Text = Val_Data
					Datainizio.Text = Val_Data
					DateContab(0) = CDate(Datainizio.Text)

					Datafine.Focus()
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' The chosen id goes into the shared Id_Progetto, which filters the deletes, the insert and
	''' the updates.
	''' </summary>
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then
			Exit Sub
		End If
		Id_Progetto = DcProgettoL.SelectedValue
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		DataInizio.Focus()
	End Sub

	''' <summary>
	''' Lists only projects that have partitadoppia rows in the range with idValuta above 1001;
	''' GROUP BY removes duplicates. It returns early when either date is blank, and then shows the
	''' title for the current Id_Progetto.
	''' </summary>
	Private Sub CaricaDcProgettiL()
		If IsNothing.IsNt(Id_Progetto) = True Then
			Id_Progetto = 0
		End If
		If IsNothing.IsNt(DataFine.Text) = True Then
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio.Text) = True Then
			Exit Sub
		End If
		sql = "Select id,titolobreve from progetti "
		sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA ON id = partitadoppia.idprogettorendiconto"
		sql = sql & vbCrLf & " where idValuta > 1001"
		sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text)
		sql = sql & " and " & StringaData(DataFine.Text)
		sql = sql & vbCrLf & " GROUP BY id,titolobreve "
		sql = sql & vbCrLf & " order by titolobreve"
		Call CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
		On Error Resume Next
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

	End Sub
	''' <summary>
	''' Redisplays the current project's title and selects it for overtyping.
	''' </summary>
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		If IsNothing.IsNt(Id_Progetto) = True Then
			Id_Progetto = 0
		End If
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
		With DcProgettoL
			.Select(0, Len(DcProgettoL.Text))
		End With
	End Sub
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		If Asc(e.KeyChar) = 13 Then
			e.Handled = True
			DataInizio.Focus()
		End If
	End Sub
	''' <summary>
	''' Shift holds the modifier bits of KeyData. For example, Shift+Delete gives 1 and is ignored.
	''' Plain Delete clears the project filter but leaves the text. Plain F8 reloads the list with
	''' projects whose title contains the typed text.
	''' </summary>
	Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
			Id_Progetto = 0
		End If
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			' The query was just assigned without "where", so this always jumps to Avanti.
			If InStr(1, sql, "where") Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo Avanti
			End If
			sql = sql & vbCrLf & " and "
Avanti:
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgettoL.Text) & "%' "
			sql = sql & vbCrLf & "  order by titolobreve"
			Call CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
			With DcProgettoL
				.Select(0, Len(DcProgettoL.Text))
			End With
		End If
	End Sub

	''' <summary>
	''' When either option becomes checked, the other is cleared. Unchecking one does not check the
	''' other.
	''' </summary>
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		If eventSender.Checked Then
			If Option1.Checked = True Then
				Option4.Checked = False
			Else
				Option4.Checked = True
			End If
		End If

	End Sub

	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
		If eventSender.Checked Then
			If Option4.Checked = True Then
				Option1.Checked = False
			Else
				Option1.Checked = True
			End If
		End If

	End Sub



	''' <summary>
	''' F12 resets the template and every existing row to a height of 19.
	''' </summary>
	Private Sub DCDataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCDataGrid1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		On Error Resume Next
		If DCDataGrid1 Is Nothing = True Then
			Exit Sub
		End If
		If KeyCode = System.Windows.Forms.Keys.F12 Then
			DCDataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DCDataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If
	End Sub
	''' <summary>
	''' Sets labels by Id_LinguaClient. Unknown codes fall back to the Italian texts, and the two
	''' option captions are the same in every language.
	''' </summary>
	Private Sub TraduciFormCalcolaDiffCambi()
		Dim Lingua As String

		On Error Resume Next

		Lingua = Id_LinguaClient
		Select Case Lingua
			Case "EN"
				DatafinetransEtichetta.Text = "To"
				DatainiziotransEtichetta.Text = "From"
				Label21.Text = "Calculate Exchange Diff."
				Label9.Text = "Project"
				Option1.Text = "InforEuro"
				Option4.Text = "Banca d'Italia"
				Exit Sub
			Case "ES"
				DatafinetransEtichetta.Text = "A"
				DatainiziotransEtichetta.Text = "Del"
				Label21.Text = "Calcular Dif. Cambio"
				Label9.Text = "Proyecto"
				Option1.Text = "InforEuro"
				Option4.Text = "Banca d'Italia"
				Exit Sub
			Case "PO"
				DatafinetransEtichetta.Text = "A"
				DatainiziotransEtichetta.Text = "De"
				Label21.Text = "Calcule Dif. Cambio"
				Label9.Text = "Projeto"
				Option1.Text = "InforEuro"
				Option4.Text = "Banca d'Italia"
				Exit Sub
			Case "FR"
				DatafinetransEtichetta.Text = "Un"
				DatainiziotransEtichetta.Text = "De"
				Label21.Text = "Calculer Diff. Changer"
				Label9.Text = "Projet"
				Option1.Text = "InforEuro"
				Option4.Text = "Banca d'Italia"


				Exit Sub

			Case Else
				DatafinetransEtichetta.Text = "Al"
				DatainiziotransEtichetta.Text = "Dal"
				Label21.Text = "Calcola Diff. Cambio"
				Label9.Text = "Progetto"
				Option1.Text = "InforEuro"
				Option4.Text = "Banca d'Italia"

				Exit Sub
		End Select
	End Sub
End Class
