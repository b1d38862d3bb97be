' Holds the event handlers of the accounting start form, which mostly check the user's permission
' flags and then open another form through LoadForm while hiding this one. On load it cleans up
' null and zero values in Partitadoppia, rebuilds two views that total next year's amounts per
' site, and shows the positive totals in DataGrid1. Command64 is the one long routine: it asks for
' an archive date, confirms the choice twice, opens the yearly archive database on cn_Synchro or
' builds it when opening fails, and then hands over to EsportaArchivio.
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class Avvio_contabilita
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Opens the ChiudiSede form only when AB_Inserisci is set. Every handler that follows uses the
	''' same pattern: it checks the permission flags, shows S_NonAutorizzato and stops if a flag is
	''' False, and otherwise calls LoadForm and hides this form.
	''' </summary>
	Private Sub Command62_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command62.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiudiSede", True)
		Me.Hide()
	End Sub

	Private Sub Command63_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command63.Click
		If AB_Bilancio = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiusuraBilancio", True)
		Me.Hide()
	End Sub

	Private Sub Command64_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command64.Click
		Dim Data_Arc As String
		Dim Corretto As Boolean

		On Error Resume Next
ReLoop:
		' Keeps asking for the date until Formatta_data reports it as valid through Corretto. The
		' previous DataArchivia is offered as the default answer.
		Data_Arc = InputBox("Data Archiviazione", "Data", DataArchivia)
		Formatta_data(Data_Arc, Corretto)
		If Corretto = False Then GoTo ReLoop
		DataArchivia = Data_Arc
		NomeArchivio = ""
		If IsNt(Nome_Db) = True Then Exit Sub
		' Stops when LaDataDef is earlier than the chosen archive date, so the archive never
		' reaches past that limit.
		If LaDataDef < DataArchivia Then
			MsgBox(S_WrongDate)
			Exit Sub
		End If
		Dim rs As Recordset
		rs = rrcd1
		' Checks only that at least one transaction exists before the archive date. If EOF is
		' reached, nothing would be archived, so the routine reports S_WrongDate and stops.
		rs.Open("select top 10 datatransazione from partitadoppia where datatransazione < " & StringaData(DataArchivia) & " order by datatransazione desc", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rs.EOF = True Then
			rs.Close()
			MsgBox(S_WrongDate)
			Exit Sub
		End If
		rs.Close()
		rs = Nothing
		' The prompt is set in every supported language just before S_Ask is shown.
		ITA = "Archivierò sino al " & DataArchivia & ", Confermi?"
		ENG = "I move to archives until " & DataArchivia & ", will you proceed?"
		ESP = "Me muevo a archivos hasta que " & DataArchivia & ", va a proceder?"
		POR = "Eu proponho arquivos até " & DataArchivia & ", você vai continuar?"
		FRA = "Je propose à archieves jusqu'à ce que " & DataArchivia & ", allez-vous procéder?"
		' The value 4 + 32 is vbYesNo plus vbQuestion. The user must answer Yes to both
		' confirmations, or nothing is touched.
		If MsgBox(S_Ask, 4 + 32) = vbNo Then Exit Sub
		If MsgBox(S_Sicuro, 4 + 32) = vbNo Then Exit Sub

		Me.Cursor = Cursors.AppStarting

		Stringa = Leggi_Server()
		On Error GoTo Errori
		' The archive database is named after the main database and the year, so Nome_Db "Contab"
		' with a date in 2019 gives "ContabArchivio2019".
		NomeArchivio = Nome_Db & "Archivio" & Year(DataArchivia)
		' This open and close only tests whether the archive exists. If the open fails, On Error
		' GoTo Errori jumps to the branch that creates the archive.
		cn_Synchro.Open(ConnServer & "Database=" & NomeArchivio)
		cn_Synchro.Close()
		On Error GoTo errsuSynchro
		cn_Synchro.Open(ConnServer & "Database=" & NomeArchivio)
		On Error Resume Next
		' Drops the procedure first so that the CREATE below does not fail on an existing one.
		' Errors from both statements are ignored under On Error Resume Next.
		sql = "DROP PROCEDURE SpegniIdInsert"
		cn_Synchro.Execute(sql)
		sql = ""
		sql = sql & vbCrLf & "CREATE PROCEDURE SpegniIdInsert"
		sql = sql & vbCrLf & "AS"
		sql = sql & vbCrLf & "BEGIN"
		sql = sql & vbCrLf & "Declare @cmd NVARCHAR(MAX)"
		' The procedure builds one "SET IDENTITY_INSERT [schema].[table] OFF" line for each table
		' with an identity column, joins the lines with FOR XML PATH, and runs the result through
		' sp_executesql.
		sql = sql & vbCrLf & "    Set @cmd = CAST((Select 'SET IDENTITY_INSERT ' + "
		sql = sql & vbCrLf & "             QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + "
		sql = sql & vbCrLf & "             QUOTENAME(t.name) + ' OFF' + CHAR(10)"
		sql = sql & vbCrLf & "             FROM sys.columns c "
		sql = sql & vbCrLf & "             JOIN sys.tables t On t.object_id = c.object_id"
		sql = sql & vbCrLf & "             WHERE c.is_identity = 1 "
		sql = sql & vbCrLf & "             ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))"
		sql = sql & vbCrLf & "EXEC sp_executesql @cmd"
		sql = sql & vbCrLf & "End"
		cn_Synchro.Execute(sql)
		cn_Synchro.Execute("SpegniIdInsert")
		' The archive already exists, so the creation branch is skipped.
		GoTo FineErrore
Errori:
		' On Error GoTo -1 clears the active error so that new handlers can take effect inside
		' this branch.
		On Error GoTo -1
		Label0.Text = "Preparazione dati!!!"
		' Runs only when the first open failed. It calls CreaArchivio with the archive name and
		' year, reopens the archive and installs the same procedure.
		CreaArchivio(NomeArchivio, Year(DataArchivia))
		On Error GoTo errsuSynchro
		cn_Synchro.Open(ConnServer & "Database=" & NomeArchivio)
		On Error Resume Next
		sql = "DROP PROCEDURE SpegniIdInsert"
		cn_Synchro.Execute(sql)
		sql = "CREATE PROCEDURE SpegniIdInsert"
		sql = sql & vbCrLf & "AS"
		sql = sql & vbCrLf & "BEGIN"
		sql = sql & vbCrLf & "Declare @cmd NVARCHAR(MAX)"
		sql = sql & vbCrLf & "    Set @cmd = CAST((Select 'SET IDENTITY_INSERT ' + "
		sql = sql & vbCrLf & "             QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + "
		sql = sql & vbCrLf & "             QUOTENAME(t.name) + ' OFF' + CHAR(10)"
		sql = sql & vbCrLf & "             FROM sys.columns c "
		sql = sql & vbCrLf & "             JOIN sys.tables t On t.object_id = c.object_id"
		sql = sql & vbCrLf & "             WHERE c.is_identity = 1 "
		sql = sql & vbCrLf & "             ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))"
		sql = sql & vbCrLf & "EXEC sp_executesql @cmd"
		sql = sql & vbCrLf & "End"
		cn_Synchro.Execute(sql)
		cn_Synchro.Execute("SpegniIdInsert")
		' AggiungiClusteredSynchro is called only for a newly built archive.
		AggiungiClusteredSynchro()
FineErrore:
		AzzeraII()
		AzzeraIISynchro()
		' Reads idDataBilancio from the progetti row with id 10000001 in the archive. Every
		' outcome closes the recordset and the connection and continues at NessunArchivio; only
		' the label text and the error handler differ.
		rrcd0.Open("Select * from progetti where id = 10000001", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF = True Then
			rrcd0.Close()
			cn_Synchro.Close()
			GoTo NessunArchivio
		End If
		If IsNt(rrcd0.Fields("idDataBilancio").Value) = True Then
			rrcd0.Close()
			cn_Synchro.Close()
			GoTo NessunArchivio
		Else
			Dim DataSync As Date
			DataSync = rrcd0.Fields("idDataBilancio").Value
			rrcd0.Close()
			cn_Synchro.Close()
			On Error GoTo errsuSynchro
			Label0.Text = "Aggiornamento dati bilancio nell'archivio"
			Label0.Refresh()
		End If
NessunArchivio:
		' Clears the archive error flag before the export starts.
		ErrArchivia = False

		' cn_Synchro was closed on every path above, so it is reopened here on the archive before
		' EsportaArchivio runs.
		cn_Synchro.Open(ConnServer & "Database=" & NomeArchivio & ";")
		EsportaArchivio()
		Me.Cursor = Cursors.Default
		CmdStop_Click(Me)

		' Stops normal flow from falling into the error handler below.
		Exit Sub
errsuSynchro:
		' Shows the error and, through Resume Next, continues with the statement after the one
		' that failed.
		MsgBox(Err.Description)
		Resume Next
	End Sub

	Private Sub Command65_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command65.Click
		LoadForm("ChiusuraPatrimoniali", True)
		Me.Hide()
	End Sub

	Private Sub Command66_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command66.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiusuraPAtrimonialiaOng", True)
		Me.Hide()
	End Sub

	Private Sub Command67_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command67.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiusuraProgettiUltima", True)
		Me.Hide()
	End Sub

	Private Sub Command68_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command68.Click
		If AB_Bilancio = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiusuraProgettiiBilancio", True)
		Me.Hide()
	End Sub

	Private Sub Command69_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command69.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiudiProgetto", True)
		Me.Hide()
	End Sub

	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		If AB_Cancella = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		' Needs both AB_Cancella and AB_Progetta.
		If AB_Progetta = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("Cancella_sede", True)
		Me.Hide()
	End Sub

	Private Sub Command70_Click()
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If AB_Progetta = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("TransfersProjToOng", True)
		Me.Hide()
	End Sub

	Private Sub Command71_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command71.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If AB_Progetta = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = Cursors.AppStarting
		LoadForm("i_RitenutaFiscale", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub Command72_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command72.Click
		Me.Cursor = Cursors.WaitCursor
		LoadForm("CalcolaDiffCambi", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub Command73_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command73.Click
		Me.Cursor = Cursors.WaitCursor
		LoadForm("DiffCambiInfoEuroImportaCsv", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub Command74_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command74.Click
		Me.Cursor = Cursors.WaitCursor
		LoadForm("cambiUicImportaCsv", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub Command75_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command75.Click
		Me.Cursor = Cursors.WaitCursor
		LoadForm("DifferenzeCambiRegistra", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' This handler and several others open their form with no permission check.
	''' </summary>
	Private Sub Command78_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command78.Click
		'CHIUSURA DEBITORI AUTONOMIA
		LoadForm("ChiusuraDebitoriCAuto", True)
		Me.Hide()
	End Sub

	Private Sub Command79_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command79.Click
		If AB_Progetta = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ric_Cespiti", True)
		Me.Hide()
	End Sub

	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If AB_Progetta = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = Cursors.AppStarting
		LoadForm("correzione_contabilità", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	Private Sub Command80_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command80.Click
		' Sets NomeContabilità to "Partitadoppia" before the form that follows is loaded.
		NomeContabilità = "Partitadoppia"
		LoadForm("I_DiffCambi", True)
		Me.Hide()
	End Sub

	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = Cursors.AppStarting
		LoadForm("Find_error", True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Runs on every activation and sets DataFat. When Ripeti is set, it clears the flag and closes
	''' Scegli_Badge, so that form is closed only once per request.
	''' </summary>
	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		On Error Resume Next
		DataFat = True
		If Ripeti = True Then
			Ripeti = False
			Scegli_Badge.Close()
		End If
	End Sub

	Private Sub Avvio_contabilita_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim AnnoSuccessivo As Integer
		' Only site 1 keeps TabPage1 and an enabled Button19.
		If Id_SedeGlobale <> 1 Then
			With SSTab1
				.TabPages.Remove(SSTab1.TabPages("TabPage1"))
			End With
		End If

		Sede_contabilita_aperta()
		On Error Resume Next
		If Id_SedeGlobale <> 1 Then Button19.Enabled = False

		Id_DataEsercizio = F_DataEsercizio
		Id_DataBilancio = F_DataBilancio

		' Deletes rows with no site, then replaces NULL flags and ids with 0. A definito value of
		' -1, the Visual Basic value of True, is changed to 1 so the column holds only 0 or 1.
		sql = "DELETE FROM Partitadoppia   where IdSede IS NULL OR IdSede =0"
		EseguiSqlComm(sql)
		sql = "Update Partitadoppia set Correzione = 0 where Correzione IS NULL"
		EseguiSqlComm(sql)

		sql = "Update Partitadoppia set Spunta = 0 where Spunta IS NULL"
		EseguiSqlComm(sql)

		sql = "Update Partitadoppia set ReportLocked = 0 where ReportLocked IS NULL"
		EseguiSqlComm(sql)
		sql = "Update Partitadoppia set definito = 0 where definito IS NULL"
		EseguiSqlComm(sql)
		sql = "Update Partitadoppia set IdContatto = 0 where IdContatto IS NULL"
		EseguiSqlComm(sql)
		sql = "Update Partitadoppia set definito = 1 where definito = -1"
		EseguiSqlComm(sql)

		' Command10 and Command1 are shown only when F_vellalor is False.
		If F_vellalor = False Then
			Command10.Visible = True
			Command1.Visible = True
		Else
			Command10.Visible = False
			Command1.Visible = False
		End If
		E_UpdateDataFattura()

		cn.Execute("Sp_Rate_partitadoppia")

		ComboLingua.Visible = False
		Dim linguastringa As String
		linguastringa = ""
		Id_LinguaClient = F_Lingua(linguastringa)
		ComboLingua.Text = Id_LinguaClient
		TraduciFormAvvio_contabilita()
		SSTab3.SelectedIndex = 0

		' A user with AB_Disabilita set stops here. The badge reset and the site views below are
		' then skipped.
		If AB_Disabilita = True Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If

		N_Badge = ""
		Id_Badge = 0

		On Error Resume Next
		CreaTemp()
		' The views cover the year after the balance year. An F_DataBilancio in 2022 selects
		' transactions from 2023-01-01 to 2023-12-31.
		AnnoSuccessivo = Year(F_DataBilancio) + 1
		' ControllaSedi is dropped and rebuilt on each load. Errors from these statements,
		' including the create, are ignored under On Error Resume Next.
		sql = "DROP view ControllaSedi "
		cn.Execute(sql)
		sql = "Create view ControllaSedi AS ("
		' TOP (100) PERCENT lets SQL Server accept the ORDER BY inside the view definition.
		sql = sql & vbCrLf & " SELECT     TOP (100) PERCENT "
		' Each site's balance is deposits minus withdrawals, grouped by site, city and balance
		' order.
		sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Euro, "
		sql = sql & vbCrLf & " partitadoppia.IdSedeCompetenza, OrdineBilancio.Ordine, "
		sql = sql & vbCrLf & " elencosedi.Città"
		sql = sql & vbCrLf & " FROM         partitadoppia INNER JOIN"
		sql = sql & vbCrLf & "                       conti ON partitadoppia.IDConto = conti.IdConto INNER JOIN"
		sql = sql & vbCrLf & "                       OrdineBilancio ON conti.IdMastro = OrdineBilancio.IDMacroContiCoge INNER JOIN"

		sql = sql & vbCrLf & "                       elencosedi ON partitadoppia.IdSedeCompetenza = elencosedi.IdSede"
		sql = sql & vbCrLf & " WHERE     (partitadoppia.DataTransazione BETWEEN CONVERT(DATETIME, '" & CStr(AnnoSuccessivo) & "-01-01 00:00:00', 102) AND CONVERT(DATETIME, '" & CStr(AnnoSuccessivo) & "-12-31 00:00:00', 102))"
		sql = sql & vbCrLf & " GROUP BY partitadoppia.IdSedeCompetenza, OrdineBilancio.Ordine, elencosedi.Città"
		sql = sql & vbCrLf & " ORDER BY partitadoppia.IdSedeCompetenza"
		sql = sql & vbCrLf & " )"
		cn.Execute(sql)
		sql = "Create view VisualizzaSedi AS ("
		sql = sql & vbCrLf & " SELECT     TOP (100) PERCENT "
		sql = sql & vbCrLf & " Città"
		sql = sql & vbCrLf & ", Euro "
		sql = sql & vbCrLf & " FROM    ControllaSedi"
		sql = sql & vbCrLf & " GROUP BY Città, Euro"
		' Only cities with a positive total are listed.
		sql = sql & vbCrLf & " Having Euro > 0"
		sql = sql & vbCrLf & " )"
		cn.Execute(sql)
		sql = "Select * from VisualizzaSedi order by Città"
		' Column 0 holds the city and column 1 the amount. With the "#,##0.00" format, 1234.5 is
		' shown as "1,234.50".
		CaricaDGridView(DataGrid1, sql, CommDG)
		DataGrid1.Columns(0).Width = 120
		DataGrid1.Columns(1).Width = 90
		DataGrid1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(1).DefaultCellStyle.Format = "#,##0.00"
	End Sub

	Private Sub Sede_contabilita_aperta()
		Text1.Text = Nome_Azienda
	End Sub

	Private Sub Avvio_contabilita_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Closing this form hands control back through Back_Form.
		Back_Form()
	End Sub

	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		LoadForm("Find_error_Badge", True)
		Me.Hide()
	End Sub

	Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
		LoadForm("ChiusuraPatrimonialiBadge", True)
		Me.Hide()
	End Sub

	Private Sub DataGrid1_Click(sender As Object, e As EventArgs) Handles DataGrid1.Click
		' Reloads the same view when the grid is clicked, but without ordering by city as the load
		' does.
		sql = "Select * from VisualizzaSedi "
		CaricaDGridView(DataGrid1, sql, CommDG)
		DataGrid1.Columns(0).Width = 120
		DataGrid1.Columns(1).Width = 90
		DataGrid1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid1.Columns(1).DefaultCellStyle.Format = "#,##0.00"
	End Sub

	Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
		LoadForm("ChiusuraPatrimonialiArrotondamento", True)
		Me.Hide()
	End Sub

	Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiusuraPAtrimonialiACurr", True)
		Me.Hide()
	End Sub

	Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ChiusuraC_PAtrimonialiACurr", True)
		Me.Hide()
	End Sub

End Class
