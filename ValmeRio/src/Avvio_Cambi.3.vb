' Handles the exchange-rate area of the program. The Command19 handler rebuilds three scratch
' tables on the temporary connection and offers three optional imports: InforEuro, Banca d'Italia
' (UIC) and UN rate files. For each chosen file it runs that file's import routine, reads the
' scratch table back and copies each row into the main database with an insert-or-update keyed by
' currency code and start date; it then fills missing currency ids on recent UIC and UN rows. The
' other handlers open forms for editing, importing, querying or browsing rates, run Access
' reports, or export all three rate sets to one folder; the forms that change data and the two
' browser forms first require the AB_Inserisci permission. The import shares the recordsets rrcd0
' (scratch side, cn_temp) and rrcd1 (main side, cn) and the progress bar, and its error handler
' uses both recordsets' state to clean up.
#Const EVOLUZIONE = 1
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ErrComm = ValmeRio.ClErrComm

Partial Friend Class Avvio_Cambi
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs the whole import in a fixed order: rebuild the scratch tables, then InforEuro, then
	''' UIC, then UN, then the id fill-in pass. Each import is skipped when the user answers No or
	''' cancels the file dialog, so any mix of the three can run.
	''' </summary>
	Private Sub Command19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command19.Click
		Dim Id_valuta As Integer
		' The progress position is kept as a Double so that steps smaller than one unit add up
		' across rows instead of being lost each time.
		Dim inc As Double
		Dim incTot As Double
		Dim stepMass As Double
		
		' The temporary connection is opened before the drops and creates, and Apri_SCTemp is
		' called again after each import routine before its scratch table is read through cn_temp.
		Apri_SCTemp()
		
		' A first run, where the drops find no table, still goes on to the creates.
		On Error Resume Next
		sql = "drop TABLE [CambiInforEuro] "
		EseguiSqlCommTmp(sql)
		
		sql = "drop TABLE [CambiUic] "
		EseguiSqlCommTmp(sql)
		
		sql = "drop TABLE [CambiUn] "
		EseguiSqlCommTmp(sql)
		
		' The three scratch tables share one layout, all columns nullable: an int key column, a
		' 10-character currency code, start and end dates and a float rate. Only the key of
		' CambiUN is named id instead of idAutoNumber.
		sql = "CREATE TABLE [CambiInforEuro] ("
		sql = sql & vbCrLf & "  [idAutoNumber] [int]  NULL ,"
		sql = sql & vbCrLf & "  [IsoValuta] [nvarchar] (10)  NULL ,"
		sql = sql & vbCrLf & "  [Inizio] [datetime] NULL ,"
		sql = sql & vbCrLf & "  [Fine] [datetime] NULL ,"
		sql = sql & vbCrLf & "  [Tasso] [float] NULL "
		sql = sql & vbCrLf & ") "
		EseguiSqlCommTmp(sql)
		
		sql = "CREATE TABLE [CambiUic] ("
		sql = sql & vbCrLf & "  [idAutoNumber] [int]  NULL ,"
		sql = sql & vbCrLf & "  [IsoValuta] [nvarchar] (10)  NULL ,"
		sql = sql & vbCrLf & "  [Inizio] [datetime] NULL ,"
		sql = sql & vbCrLf & "  [Fine] [datetime] NULL ,"
		sql = sql & vbCrLf & "  [Tasso] [float] NULL "
		sql = sql & vbCrLf & ") "
		EseguiSqlCommTmp(sql)
		
		sql = "CREATE TABLE [CambiUN] ("
		sql = sql & vbCrLf & "  [id] [int]  NULL ,"
		sql = sql & vbCrLf & "  [IsoValuta] [nvarchar] (10)  NULL ,"
		sql = sql & vbCrLf & "  [Inizio] [datetime] NULL ,"
		sql = sql & vbCrLf & "  [Fine] [datetime] NULL ,"
		sql = sql & vbCrLf & "  [Tasso] [float] NULL "
		sql = sql & vbCrLf & ") "
		EseguiSqlCommTmp(sql)
		' From here any error is shown at errori and ends the job, with its row not saved.
		On Error GoTo errori
		
		If MsgBox(S_AskImport & " Tab. InforEuro!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			CommonDialog1Open.FileName = "CambiInforEuro.Txt"
			CommonDialog1Open.Filter = "Text files | CambiInforEuro*.txt"
			' A cancelled dialog blanks FileName, so the IsNt test below skips this import without
			' raising an error.
			If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then CommonDialog1Open.FileName = ""
			If Not IsNt(CommonDialog1Open.FileName) Then
				On Error GoTo errori
				Label1.Text = "Cambi InforEuro"
				ImportazioneInforEuroTxt(CommonDialog1Open.FileName)
				Apri_SCTemp()
				Me.Refresh()
				' Only scratch rows that start after 2008 are copied to the main table; older rows
				' are read past.
				rrcd0.Open("select * from CambiInforEuro where year(inizio) > 2008", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				
				If Not rrcd0.EOF Then
					ProgressBar1.Visible = True
					inc = 0
					incTot = 0
					' MoveLast before reading RecordCount makes the count cover every row, and
					' MoveFirst rewinds for the loop. With a maximum of 100 and 400 rows, each row
					' advances the bar by 0.25.
					rrcd0.MoveLast()
					stepMass = CDbl(ProgressBar1.Maximum) / rrcd0.RecordCount
					rrcd0.MoveFirst()
				End If
				' Each scratch row is looked up in the main table by currency code and start date.
				' The row found is overwritten, otherwise a new one is added, so running the same
				' file twice updates the rows instead of duplicating them.
				Do While Not rrcd0.EOF
					With rrcd1
						sql = "select * from CambiInfoEuro where"
						' Double quotes are stripped and single quotes are doubled so the code can
						' sit inside the quoted SQL literal; for example, O'X becomes O''X.
						sql = sql & vbCrLf & " isoValuta = '" & Trim(Replace(Replace(rrcd0.Fields("IsoValuta").Value, """", ""), "'", "''")) & "'"
						sql = sql & vbCrLf & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
						' The keyset, pessimistic cursor on the main connection cn is what lets
						' the matched row be edited, or a new one added, through this same
						' recordset.
						.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
						If .EOF Then
							.AddNew()
						End If
						' The stored code is trimmed and stripped of double quotes only; single
						' quotes stay as they are, because this value is assigned to a field and
						' is not part of SQL text.
						.Fields("IsoValuta").Value = Trim(Replace(rrcd0.Fields("IsoValuta").Value, """", ""))
						.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
						.Fields("Fine").Value = rrcd0.Fields("Fine").Value
						.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
						.Update()
						.Close()
					End With
					' If the next step would pass the maximum, the bar restarts from zero, so the
					' Value assignment never goes beyond its range because of rounding. With 3
					' rows and a maximum of 100, the steps are 33.3, 66.7 and then about 100.
					If inc + stepMass > ProgressBar1.Maximum Then
						inc = 0
					End If
					inc = inc + stepMass
					' Option Strict Off lets the Double be converted to the integer Value property
					' here; 66.67 is shown as 67.
					ProgressBar1.Value = inc
					rrcd0.MoveNext()
				Loop 
				rrcd0.Close()
			End If
		End If
		
		
		If MsgBox(S_AskImport & " Tab. Banca d'Italia!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			Label1.Text = "Cambi UIC"
			CommonDialog1Open.FileName = "CambiUic.Txt"
			CommonDialog1Open.Filter = "Text files | *UIC*.txt"
			If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then CommonDialog1Open.FileName = ""
			If Not IsNt(CommonDialog1Open.FileName) Then
				On Error GoTo errori
				ImportazioneUICTxt(CommonDialog1Open.FileName)
				Apri_SCTemp()
				rrcd0.Open("select * from CambiUic where year(inizio) > 2008", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				
				If Not rrcd0.EOF Then
					ProgressBar1.Visible = True
					inc = 0
					incTot = 0
					rrcd0.MoveLast()
					stepMass = CDbl(ProgressBar1.Maximum) / rrcd0.RecordCount
					rrcd0.MoveFirst()
				End If
				
				Do While Not rrcd0.EOF
					With rrcd1
						sql = "select * from cambiuic where"
						' Unlike the other two imports, the code is matched here with like instead
						' of =, and no wildcard characters are added to it.
						sql = sql & vbCrLf & " isoValuta like '" & Trim(Replace(Replace(rrcd0.Fields("IsoValuta").Value, """", ""), "'", "''")) & "'"
						sql = sql & vbCrLf & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
						.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
						
						If .EOF Then
							.AddNew()
						End If
						.Fields("IsoValuta").Value = Trim(Replace(rrcd0.Fields("IsoValuta").Value, """", ""))
						' The currency id is looked up from the just-assigned ISO code. The code
						' itself is trimmed and, as in the other imports, its double quotes are
						' stripped.
						Id_valuta = F_Valuta(.Fields("IsoValuta").Value)
						.Fields("IdValuta").Value = Id_valuta
						
						' Imported UIC rows are stored with idprogetto and idsede set to zero, and
						' an existing matched row gets these zeros as well.
						.Fields("idprogetto").Value = 0
						.Fields("idsede").Value = 0
						.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
						.Fields("Fine").Value = rrcd0.Fields("Fine").Value
						.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
						.Update()
						.Close()
					End With
					If inc + stepMass > ProgressBar1.Maximum Then
						inc = 0
					End If
					inc = inc + stepMass
					ProgressBar1.Value = inc
					rrcd0.MoveNext()
				Loop 
				rrcd0.Close()
			End If
		End If
		
		If MsgBox(S_AskImport & " Tab. UN!", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			Label1.Text = "Cambi UN"
			CommonDialog1Open.FileName = "CambiUn.Txt"
			CommonDialog1Open.Filter = "Text files | *UN.txt"
			If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then CommonDialog1Open.FileName = ""
			If Not IsNt(CommonDialog1Open.FileName) Then
				On Error GoTo errori
				ImportazioneUNTxt(CommonDialog1Open.FileName)
				
				Apri_SCTemp()
				Label1.Text = "Cambi UN"
				' The UN scratch table is opened whole by name, so unlike the other two imports it
				' has no year filter.
				rrcd0.Open("Cambiun", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				
				If Not rrcd0.EOF Then
					ProgressBar1.Visible = True
					inc = 0
					incTot = 0
					rrcd0.MoveLast()
					stepMass = CDbl(ProgressBar1.Maximum) / rrcd0.RecordCount
					rrcd0.MoveFirst()
				End If
				
				Do While Not rrcd0.EOF
					With rrcd1
						sql = "select * from cambiun where"
						sql = sql & vbCrLf & " isoValuta = '" & Trim(Replace(Replace(rrcd0.Fields("IsoValuta").Value, """", ""), "'", "''")) & "'"
						sql = sql & vbCrLf & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
						.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
						If .EOF Then
							.AddNew()
						End If
						.Fields("IsoValuta").Value = Trim(Replace(rrcd0.Fields("IsoValuta").Value, """", ""))
						' The currency id comes from the code just stored, after trimming and
						' quote stripping, in the same way as in the UIC import.
						Id_valuta = F_Valuta(.Fields("IsoValuta").Value)
						.Fields("IdValuta").Value = Id_valuta
						
						.Fields("idprogetto").Value = 0
						.Fields("idsede").Value = 0
						.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
						.Fields("Fine").Value = rrcd0.Fields("Fine").Value
						.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
						.Update()
						.Close()
					End With
					
					If inc + stepMass > ProgressBar1.Maximum Then
						inc = 0
					End If
					inc = inc + stepMass
					ProgressBar1.Value = inc
					rrcd0.MoveNext()
				Loop 
				rrcd0.Close()
			End If
		End If
		
		
		' This fill-in pass runs whether or not any import was chosen. It works directly on the
		' main tables and fixes rows that still lack a positive IdValuta.
		With rrcd1
			' In year Y the filter keeps rows that start in Y-1 or Y. Rows whose IdValuta is null
			' are not picked by the not-greater-than-zero test, because the comparison yields
			' unknown.
			.Open("select * from CambiUic where not IdValuta > 0 and year(inizio) > " & Year(Today) - 2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			If Not .EOF Then
				ProgressBar1.Visible = True
				inc = 0
				incTot = 0
				.MoveLast()
				stepMass = CDbl(ProgressBar1.Maximum) / .RecordCount
				.MoveFirst()
			End If
			Do While Not .EOF
				' Each row is updated in place with the id F_Valuta finds for its stored code,
				' whatever that id turns out to be.
				Id_valuta = F_Valuta(.Fields("IsoValuta").Value)
				.Fields("IdValuta").Value = Id_valuta
				.Update()
				If inc + stepMass > ProgressBar1.Maximum Then
					inc = 0
				End If
				inc = inc + stepMass
				ProgressBar1.Value = inc
				.MoveNext()
			Loop 
			.Close()
		End With
		
		With rrcd1
			' Same fill-in pass for the UN table, with the same two-year window.
			.Open("select * from CambiUn  where not IdValuta > 0 and year(inizio) > " & Year(Today) - 2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			If Not .EOF Then
				ProgressBar1.Visible = True
				inc = 0
				incTot = 0
				.MoveLast()
				stepMass = CDbl(ProgressBar1.Maximum) / .RecordCount
				.MoveFirst()
			End If
			Do While Not .EOF
				Id_valuta = F_Valuta(.Fields("IsoValuta").Value)
				.Fields("IdValuta").Value = Id_valuta
				.Update()
				If inc + stepMass > ProgressBar1.Maximum Then
					inc = 0
				End If
				inc = inc + stepMass
				ProgressBar1.Value = inc
				.MoveNext()
			Loop 
			.Close()
		End With
		
		' On normal completion the label and progress bar are cleared and the error handler below
		' is skipped.
		Label1.Text = ""
		ProgressBar1.Visible = False
		Exit Sub
' A failure at any step, including in the fill-in passes, ends the whole job here, and later
' imports do not run.
errori: 
		MsgBox(Err.Description)
		If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
			' A pending AddNew or edit is cancelled before Close, because ADO raises an error when
			' a recordset is closed while an edit is in progress.
			If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
			rrcd1.Close()
		End If
		If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()
		Label1.Text = ""
		ProgressBar1.Visible = False
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Insert permission is checked before any form that changes data is opened; the query-only
		' forms and the reports have no such check.
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The wait cursor is shown while the target form loads, and this menu form is then hidden
		' rather than closed.
		LoadForm("CambiFiFo", True)
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command23.Click
		LoadForm("cambInfoEuroInterroga", True)
		Me.Hide()
	End Sub
	
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("cambInfoEuroImportaCsv", True)
		Me.Hide()
	End Sub
	
	Private Sub Command25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command25.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The shared Id_sede is reset to zero before the browser form loads, so that form does not
		' start from a value left by earlier use.
		Id_sede = 0
		LoadForm("frmBrowserUn", True)
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("cambInfoEuro", True)
		Me.Hide()
	End Sub
	
	Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		LoadForm("CambiInfoEuroApplicaProgetti", True)
		Me.Hide()
	End Sub
	
	Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		LoadForm("CambiInfoEuroProgetti", True)
		Me.Hide()
	End Sub
	
	Private Sub Command29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command29.Click
		LoadForm("cambiUicInterroga", True)
		Me.Hide()
	End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Runs the named report from the Access database at Percorso_db.
		AccessReport(Percorso_db, "Transfershq", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("cambiUicImportaCsv", True)
		Me.Hide()
	End Sub
	
	Private Sub Command31_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command31.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("cambiUic", True)
		Me.Hide()
	End Sub
	
	Private Sub Command32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command32.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("ImportaTassiUn", True)
		Me.Hide()
	End Sub
	
	Private Sub Command33_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command33.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("cambiUn", True)
		Me.Hide()
	End Sub
	
	Private Sub Command34_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command34.Click
		LoadForm("cambiUnInterroga", True)
		Me.Hide()
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "ElencoValutePerProgetti", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		If Not AB_Inserisci Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' As in Command25, the shared Id_sede is cleared before the browser form opens.
		Id_sede = 0
		LoadForm("frmBrowser", True)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Hide()
	End Sub
	
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "Exchange Rates", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		Dim ris As String
		
		' The export runs only when the folder dialog returns a path.
		ris = BrowseFolder(FolderBrowserDialog1)
		If Not IsNt(ris) Then
			' The trailing backslash is added once, and the same folder path is passed to all
			' three export routines, which run in order: InforEuro, then UIC, then UN.
			ris = ris & "\"
			EsportaInfoEuroTxt(ris)
			EsportaUICTxt(ris)
			EsportaUNTxt(ris)
		End If
	End Sub
	
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		LoadForm("movimenti_mastri_trasf", True)
		Me.Hide()
	End Sub
	
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "Transfershq1", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
End Class
