' Each handler here serves one button on the budget start form. Some open a named Access report
' from the database at Percorso_db while the wait cursor shows. Others load another form after
' permission and project checks, then hide this one. ComBudget11 does the most: it rounds the
' project's amounts in partitadoppia, then either rebuilds the project's rows in
' partitadoppiaExtra or refreshes them, and finally opens the report form. Every handler relies on
' module-level state set elsewhere, such as Id_Progetto, cn, sql and rrcd1.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Friend Class Avvio_budget
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Switches to the busy cursor while AccessReport runs, and back to the default when the call
	''' returns.
	''' </summary>
	Private Sub ComBudget10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget10.Click
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Passes the same database path and mode argument as the other report buttons; only the
		' report name changes.
		AccessReport(Percorso_db, "Exchange Rates", 2)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Runs in a fixed order: check the project, check its budget, build the balance queries, round
	''' the amounts, then copy or refresh the extra rows. It ends by opening the report form.
	''' </summary>
	Private Sub ComBudget11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget11.Click
		
		' With no project chosen, focus moves to the project selector and nothing is changed.
		If IsNt(Id_Progetto) = True Then
			DcProg1.Focus()
			Exit Sub
		End If
		' If no budget exists for the project, the handler stops here, so no rounding or copying
		' happens.
		If VerificaBudget(Id_Progetto) = False Then
			MsgBox(S_NoBudget)
			Exit Sub
		End If
		' CreaQueryBilanci runs before any table is touched by this handler.
		CreaQueryBilanci()

		' These four updates round the project's amounts to two decimals, for example 10.456
		' becomes 10.46. Only rows dated after Id_DataBilancio are changed; StringaData puts that
		' date into the SQL text. Earlier rows keep their stored precision.
		cn.Execute("update partitadoppia Set Eurodepositi = Round(Eurodepositi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))
		cn.Execute("update partitadoppia Set EuroPrelievi = Round(EuroPrelievi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))
		cn.Execute("update partitadoppia Set Importodepositi = Round(Importodepositi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))
		cn.Execute("update partitadoppia Set ImportoPrelievi = Round(ImportoPrelievi, 2) where idProgettoRendiconto = " & Id_Progetto & " and datatransazione > " & StringaData(Id_DataBilancio))

		NomeTabellaBudget = F_TabBudget(Id_Progetto)
		Dim strInput As String = ""

		strInput = ""
		If IsNt(strInput) = False Then
			NomeTabellaBudget = strInput
		End If
		' Nome_tabella carries the same budget table name as NomeTabellaBudget.
		Nome_tabella = NomeTabellaBudget
		Dim Risposta As Short
		' The recordset is opened only to test whether the project has any rows. With none, the
		' prompt and both copy paths are skipped and control goes straight to OK. It is closed on
		' both branches so rrcd1 can be opened again.
		rrcd1.Open("select idprogettorendiconto from partitadoppia where idprogettorendiconto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd1.EOF = True Then
			rrcd1.Close()
			GoTo OK
		Else
			rrcd1.Close()
		End If
		' Yes rebuilds the extra rows from partitadoppia. Any other answer keeps the existing
		' extra rows and only refreshes some of their values.
		Risposta = MsgBox(S_Q_ImportBK, MsgBoxStyle.YesNo)

		If Risposta = MsgBoxResult.Yes Then
			' From here, any error jumps to ERRORE2, which shows the message and leaves without
			' opening the report form.
			On Error GoTo ERRORE2
ERRORE: 
			' Turns NULL ReportLocked values into 0 across the whole table, not just this project,
			' so the copied rows carry 0 instead of NULL.
			sql = "UPDATE partitadoppia  set ReportLocked=0 where ReportLocked IS NULL"
			cn.Execute(sql)
			' Removes only the project's extra rows whose IdProgettoAdmin equals the project. Rows
			' with another IdProgettoAdmin value are kept.
			sql = "delete from partitadoppiaextra "
			sql = sql & vbCrLf & " where  idprogettorendiconto = " & Id_Progetto
			sql = sql & vbCrLf & " AND "
			sql = sql & vbCrLf & " ("
			sql = sql & vbCrLf & "  IdProgettoAdmin = " & Id_Progetto
			sql = sql & vbCrLf & " )"
			cn.Execute(sql)
			'
			sql = "INSERT INTO partitadoppiaExtra"
			' Columns are matched by position with the select list below. A column added here
			' needs a value at the same place there.
			sql = sql & vbCrLf & " (NumeroTransazioneTemp"
			sql = sql & vbCrLf & " ,NumeroTransazione"
			sql = sql & vbCrLf & " ,DataTransazione"
			sql = sql & vbCrLf & " ,IDConto"
			sql = sql & vbCrLf & " ,IDContatto"
			sql = sql & vbCrLf & " ,IdValuta"
			sql = sql & vbCrLf & " ,ImportoDepositi"
			sql = sql & vbCrLf & " ,ImportoPrelievi"
			sql = sql & vbCrLf & " ,Description"
			sql = sql & vbCrLf & " ,Ref_Nr"
			sql = sql & vbCrLf & " ,EuroDepositi"
			sql = sql & vbCrLf & " ,EuroPrelievi"
			sql = sql & vbCrLf & " ,IsoValuta"
			sql = sql & vbCrLf & " ,DareRendiconto"
			sql = sql & vbCrLf & " ,AvereRendiconto"
			sql = sql & vbCrLf & " ,Dividi"
			sql = sql & vbCrLf & " ,IdProgetto"
			sql = sql & vbCrLf & " ,DataReport"
			sql = sql & vbCrLf & " ,Spunta"
			sql = sql & vbCrLf & " ,Correzione"
			sql = sql & vbCrLf & " ,Definito"
			sql = sql & vbCrLf & " ,IdSede"
			sql = sql & vbCrLf & " ,IdProgettoAdmin"
			sql = sql & vbCrLf & " ,ComodoAutoNumberSede"
			sql = sql & vbCrLf & " ,idSedeLocale"
			sql = sql & vbCrLf & " ,idprogettorendiconto"
			sql = sql & vbCrLf & " ,idgruppo"
			sql = sql & vbCrLf & " ,SezIva"
			sql = sql & vbCrLf & " ,TipoIva"
			sql = sql & vbCrLf & " ,NumeroFattura"
			sql = sql & vbCrLf & " ,NumeroFatturaAcquisto"
			sql = sql & vbCrLf & " ,DataFattura"
			sql = sql & vbCrLf & " ,TraIva"
			sql = sql & vbCrLf & " ,Aliquota"
			sql = sql & vbCrLf & " ,QuotaDeduzione"
			sql = sql & vbCrLf & " ,TassoCambio"
			sql = sql & vbCrLf & " ,IdSedeCompetenza"
			sql = sql & vbCrLf & " ,IdSedeAmm"
			sql = sql & vbCrLf & " ,idpagamento"
			sql = sql & vbCrLf & " ,IdImpegnoDettaglio"
			sql = sql & vbCrLf & " ,IdOrigine"
			sql = sql & vbCrLf & " ,Seleziona"
			sql = sql & vbCrLf & " ,Badge,Loco,ReportLocked)"

			' Copies every partitadoppia row of the project. Most columns pass through unchanged;
			' the literals and IdTransazione below fill the administrative and link columns.
			sql = sql & vbCrLf & " select"
			sql = sql & vbCrLf & " NumeroTransazioneTemp"
			sql = sql & vbCrLf & " ,NumeroTransazione"
			sql = sql & vbCrLf & " ,DataTransazione"
			sql = sql & vbCrLf & " ,IDConto"
			sql = sql & vbCrLf & " ,IDContatto"
			sql = sql & vbCrLf & " ,IdValuta"
			sql = sql & vbCrLf & " ,ImportoDepositi"
			sql = sql & vbCrLf & " ,ImportoPrelievi"
			sql = sql & vbCrLf & " ,Description"
			sql = sql & vbCrLf & " ,Ref_Nr"
			sql = sql & vbCrLf & " ,EuroDepositi"
			sql = sql & vbCrLf & " ,EuroPrelievi"
			sql = sql & vbCrLf & " ,IsoValuta"
			sql = sql & vbCrLf & " ,DareRendiconto"
			sql = sql & vbCrLf & " ,AvereRendiconto"
			sql = sql & vbCrLf & " ,Dividi"
			sql = sql & vbCrLf & " ,IdProgetto"
			sql = sql & vbCrLf & " ,DataReport"
			sql = sql & vbCrLf & " ,Spunta"
			sql = sql & vbCrLf & " ,Correzione"
			sql = sql & vbCrLf & " ,Definito"
			sql = sql & vbCrLf & " ,IdSede"
			' The project id as a literal fills IdProgettoAdmin, which lets the delete above find
			' these rows on the next rebuild.
			sql = sql & vbCrLf & " ," & Id_Progetto
			sql = sql & vbCrLf & " ,ComodoAutoNumberSede"
			sql = sql & vbCrLf & " ,idSedeLocale"
			sql = sql & vbCrLf & " ,idprogettorendiconto"
			sql = sql & vbCrLf & " ,idgruppo"
			sql = sql & vbCrLf & " ,SezIva"
			sql = sql & vbCrLf & " ,TipoIva"
			sql = sql & vbCrLf & " ,NumeroFattura"
			sql = sql & vbCrLf & " ,NumeroFatturaAcquisto"
			sql = sql & vbCrLf & " ,DataFattura"
			sql = sql & vbCrLf & " ,TraIva"
			sql = sql & vbCrLf & " ,Aliquota"
			sql = sql & vbCrLf & " ,QuotaDeduzione"
			sql = sql & vbCrLf & " ,TassoCambio"
			sql = sql & vbCrLf & " ,IdSedeCompetenza"
			sql = sql & vbCrLf & " ,IdSedeAmm"
			' idpagamento and IdImpegnoDettaglio start at 0 in the copy.
			sql = sql & vbCrLf & " ,0"
			sql = sql & vbCrLf & " ,0"
			' The source row's IdTransazione goes into IdOrigine, linking each copy back to its
			' partitadoppia row. Seleziona follows as 0.
			sql = sql & vbCrLf & " ,IdTransazione"
			sql = sql & vbCrLf & " ,0"
			sql = sql & vbCrLf & " ,Badge"
			sql = sql & vbCrLf & " ,Loco, ReportLocked"
			sql = sql & vbCrLf & " from partitadoppia Pe"
			sql = sql & vbCrLf & " where  "
			sql = sql & vbCrLf & " ("
			sql = sql & vbCrLf & " idprogettorendiconto = " & Id_Progetto
			sql = sql & vbCrLf & " )"

			On Error GoTo ERRORE2

			cn.Execute(sql)
			' Kept rows of this project that still have IdProgettoAdmin 0 take the project id as
			' their IdProgettoAdmin.
			sql = " update partitadoppiaextra set idprogettoadmin =  idprogettorendiconto where idprogettoadmin =0  " & _
			" and ( idprogettorendiconto = " & Id_Progetto
			sql = sql & " )"
			cn.Execute(sql)
			
		Else
			' Each of the refresh updates below runs even if an earlier one fails.
			On Error Resume Next
			
			' Each extra row is matched to partitadoppia rows by transaction number, seat,
			' currency and both original amounts. Max gives one value when several rows match. The
			' NOT ... IS NULL condition leaves the row unchanged when nothing matches. For
			' example, an extra row with ImportoDepositi 100 and no source row with 100 keeps its
			' old EuroDepositi instead of becoming NULL.
			sql = "Update partitadoppiaExtra SET EuroDepositi ="
			sql = sql & vbCrLf & "  (Select Max(EuroDepositi) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi)"
			sql = sql & vbCrLf & " WHERE ( idprogettorendiconto = " & Id_Progetto & ")"
			sql = sql & vbCrLf & " AND NOT  (Select Max(EuroDepositi) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi) IS NULL"
			cn.Execute(sql)
			
			' Same matching as above, applied to EuroPrelievi.
			sql = "Update partitadoppiaExtra SET EuroPrelievi ="
			sql = sql & vbCrLf & "  (Select Max(EuroPrelievi) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi)"
			sql = sql & vbCrLf & " WHERE ( idprogettorendiconto = " & Id_Progetto & ")"
			sql = sql & vbCrLf & " AND NOT  (Select Max(EuroPrelievi) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi) IS NULL"
			cn.Execute(sql)
			
			' IsoValuta is matched without the amounts, so an extra row takes the code even if its
			' amounts differ from the source.
			sql = "Update partitadoppiaExtra SET IsoValuta ="
			sql = sql & vbCrLf & "  (Select Max(IsoValuta) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta )"
			sql = sql & vbCrLf & " WHERE ( idprogettorendiconto = " & Id_Progetto & ")"
			sql = sql & vbCrLf & " AND NOT  (Select Max(IsoValuta) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta ) IS NULL"
			cn.Execute(sql)
			
			' DareRendiconto and AvereRendiconto below use the full five-column match, with the
			' same guard against NULL.
			sql = "Update partitadoppiaExtra SET DareRendiconto ="
			sql = sql & vbCrLf & " (Select Max(DareRendiconto) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi)"
			sql = sql & vbCrLf & " WHERE ( idprogettorendiconto = " & Id_Progetto & ")"
			sql = sql & vbCrLf & " AND NOT (Select Max(DareRendiconto) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi) IS NULL"
			cn.Execute(sql)
			
			sql = "Update partitadoppiaExtra SET AvereRendiconto ="
			sql = sql & vbCrLf & "  (Select Max(AvereRendiconto) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi)"
			sql = sql & vbCrLf & " WHERE ( idprogettorendiconto = " & Id_Progetto & ")"
			sql = sql & vbCrLf & " AND NOT  (Select Max(AvereRendiconto) From partitadoppia  "
			sql = sql & vbCrLf & "  Where  numerotransazione = partitadoppiaExtra.numerotransazione"
			sql = sql & vbCrLf & "  AND  idsede = partitadoppiaExtra.idsede"
			sql = sql & vbCrLf & "  AND  idvaluta = partitadoppiaExtra.idvaluta"
			sql = sql & vbCrLf & "  AND  ImportoDepositi = partitadoppiaExtra.ImportoDepositi"
			sql = sql & vbCrLf & "  AND  ImportoPrelievi = partitadoppiaExtra.ImportoPrelievi) IS NULL"
			cn.Execute(sql)
		End If
' Reached directly when the project has no rows, or after either branch finishes without an error.
OK: 
		
		' The report form is loaded and this form is hidden, not closed.
		TreatForms.LoadForm("Gestione_BudgetReportAndSALExtra", True)
		Me.Hide()
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
		
' Shows the error text. The cursor is left as it was and no form is opened.
ERRORE2: 
		MsgBox(Err.Description)
		Exit Sub
		
		
	End Sub
	
	
	
	''' <summary>
	''' Needs both the AB_Inserisci permission and a chosen project. A missing project exits without
	''' any message.
	''' </summary>
	Private Sub ComBudget14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget14.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If IsNt(Id_Progetto) = True Then
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Call TreatForms.LoadForm("gestione_budgetVisualizza", True)
		Me.Hide()
		
		Exit Sub
		MsgBox(Err.Description)
		Resume Next
		
	End Sub
	
	
	''' <summary>
	''' Opens the report Info_AmministrativePerIntervallo.
	''' </summary>
	Private Sub ComBudget15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget15.Click
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "Info_AmministrativePerIntervallo", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	''' <summary>
	''' Opens the report Info_Amministrative.
	''' </summary>
	Private Sub ComBudget18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget18.Click
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "Info_Amministrative", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
	''' <summary>
	''' Only the AB_Inserisci permission is checked here. Unlike ComBudget14, no project test is
	''' made before the ChiudiProgetto form is loaded.
	''' </summary>
	Private Sub ComBudget19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget19.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
		Else
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			Call TreatForms.LoadForm("ChiudiProgetto", True)
			Me.Hide()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	
	''' <summary>
	''' Opens the report Info_AmministrativeTipo.
	''' </summary>
	Private Sub ComBudget21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComBudget21.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "Info_AmministrativeTipo", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
End Class
