' Copies the chart-of-accounts tables gruppicoge and GruppiCogeRiclCee from the database named
' DbSource into the one named DbOut, using module-level state such as cn, sSql, Id_SedeGlobale and
' errorImp. Each table follows the same pattern. An INSERT…SELECT adds source rows whose key is
' absent in the target, then correlated UPDATEs overwrite target columns with non-null source
' values. For gruppicoge a final DELETE also removes target rows that no longer exist at the
' source. Statements run through CreaEseguiSpImport, and when errorImp is set after the gruppicoge
' insert, a row-by-row ADO copy from the synchro connection takes its place.
Partial Module ImportaInHq1
	
	
	''' <summary>
	''' Works in a fixed order: insert missing groups, refresh selected columns, delete orphans,
	''' then log through AggiornaSynchro. The sede filters apply only to the insert and its
	''' fallback, while the column updates look at every target row.
	''' </summary>
	Public Sub Import_gruppicoge(ByRef DbOut As String, ByRef DbSource As String)
		' Any runtime error jumps to errori, which shows the message and resumes at the following
		' statement, so one failing step does not stop the later ones.
		On Error GoTo errori
		' k is the progress-bar step per record and Prog the running position; both are Double so
		' fractional steps accumulate.
		Dim k, Prog As Double
		
		
		' Every gruppicoge row on cn with no sede is given the current sede id, so later sede
		' comparisons on that table do not meet NULL.
		cn.Execute("UPDATE GruppiCoge set IdSedelocale  =  " & Id_SedeGlobale & " WHERE IdSedeLocale IS NULL")
		
		Err.Clear()
		sSql = ""
		sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[gruppicoge] ("
		sSql = sSql & vbCrLf & "IDGruppo"
		sSql = sSql & vbCrLf & " ,IdGruppi"
		sSql = sSql & vbCrLf & " ,IdSottogruppi"
		sSql = sSql & vbCrLf & " ,Gruppi"
		sSql = sSql & vbCrLf & " ,Sottogruppi"
		sSql = sSql & vbCrLf & " ,Dettagli"
		sSql = sSql & vbCrLf & " ,IDMacro"
		sSql = sSql & vbCrLf & " ,Category"
		sSql = sSql & vbCrLf & " ,Number"
		sSql = sSql & vbCrLf & " ,Number1"
		sSql = sSql & vbCrLf & " ,BudgetItem"
		sSql = sSql & vbCrLf & " ,BExcl"
		sSql = sSql & vbCrLf & " ,CDir "
		sSql = sSql & vbCrLf & " ,CFix  "
		sSql = sSql & vbCrLf & " ,IDAreaOng"
		sSql = sSql & vbCrLf & " ,IDBilETS "
		sSql = sSql & vbCrLf & " ,IDEcon "
		sSql = sSql & vbCrLf & " ,IDAreaBil"
		sSql = sSql & vbCrLf & " ,IDBilCee"
		sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
		sSql = sSql & vbCrLf & " ,idSedeLocale"
		sSql = sSql & vbCrLf & " )"
		sSql = sSql & vbCrLf & " SELECT "
		sSql = sSql & vbCrLf & "IDGruppo"
		sSql = sSql & vbCrLf & " ,IdGruppi"
		sSql = sSql & vbCrLf & " ,IdSottogruppi"
		sSql = sSql & vbCrLf & " ,Gruppi"
		sSql = sSql & vbCrLf & " ,Sottogruppi"
		sSql = sSql & vbCrLf & " ,Dettagli"
		sSql = sSql & vbCrLf & " ,IDMacro"
		sSql = sSql & vbCrLf & " ,Category"
		sSql = sSql & vbCrLf & " ,Number"
		sSql = sSql & vbCrLf & " ,Number1"
		sSql = sSql & vbCrLf & " ,BudgetItem"
		sSql = sSql & vbCrLf & " ,BExcl"
		sSql = sSql & vbCrLf & " ,CDir "
		sSql = sSql & vbCrLf & " ,CFix  "
		sSql = sSql & vbCrLf & " ,IDAreaOng"
		sSql = sSql & vbCrLf & " ,IDBilETS "
		sSql = sSql & vbCrLf & " , IDEcon "
		sSql = sSql & vbCrLf & " ,IDAreaBil"
		sSql = sSql & vbCrLf & " ,IDBilCee"
		sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
		sSql = sSql & vbCrLf & " ,idSedeLocale"
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		' The WHERE is built from optional prefixes, each ending in "and", followed by the NOT
		' EXISTS test that is always present, so the clause is valid whichever prefixes apply.
		sSql = sSql & vbCrLf & " where "
		' The main sede (id 1) imports only rows owned by other sedi; rows with idsedelocale 1 are
		' left out.
		If Id_SedeGlobale = 1 Then
			sSql = sSql & vbCrLf & " idsedelocale > 1 "
			sSql = sSql & vbCrLf & " and "
		End If
		' A coordination site that differs from Id_sede also skips its own rows. With
		' Id_SedeGlobale 3, only rows with idsedelocale > 1 and <> 3 pass.
		If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
			
			sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
			sSql = sSql & vbCrLf & " And "
			
		End If
		
		
		' IDGruppo is the match key: a source row is inserted only when no target row has the same
		' IDGruppo, so re-running the import does not duplicate groups.
		sSql = sSql & vbCrLf & " NOT Exists ( select IDGruppo  "
		sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where "
		sSql = sSql & vbCrLf & " IDGruppo = [" & DbSource & "].[dbo].[gruppicoge].IDGruppo"
		sSql = sSql & vbCrLf & ")"
		CreaEseguiSpImport(sSql)
		
		' When errorImp is True after the set-based insert, that insert is replaced by a
		' record-by-record copy read through CnS.
		If errorImp = True Then
			CnS.Open(StringaSynchro)
			sSql = "select * from gruppicoge"
			If Id_SedeGlobale = 1 Then
				sSql = sSql & vbCrLf & " where "
				sSql = sSql & vbCrLf & " idsedelocale > 1 "
			End If
			If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
				sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
			End If
			
			' Opened as a keyset cursor (1) with pessimistic locking (2), which gives a usable
			' RecordCount after MoveLast.
			rrcd0.Open(sSql, CnS, 1, 2)
			If rrcd0.EOF = False Then
				ImportaParziale.Comunica.Text = "gruppicoge"
				ImportaParziale.Refresh()
				ImportaParziale.ProgressBar1.Visible = True
				rrcd0.MoveLast()
				' With a bar Maximum of 100 and 40 records, k = 2.5, so the bar fills at the last
				' record. This only runs when records exist, so there is no division by zero.
				k = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
				Prog = 0
				rrcd0.MoveFirst()
				ImportaParziale.ProgressBar1.Value = Prog
			End If
			' The State check stops the loop at once if the Open above failed and the handler
			' resumed here.
			Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
				sSql = "select * from "
				sSql = sSql & vbCrLf & " gruppicoge"
				sSql = sSql & vbCrLf & " where "
				sSql = sSql & vbCrLf & " IDGruppo = " & rrcd0.Fields("IdGruppo").Value
				' Looks up the same IDGruppo on cn. An existing row is overwritten in place and a
				' missing one is created with AddNew, so each record is an upsert.
				rrcd1.Open(sSql, cn, 1, 2)
				
				If rrcd1.EOF = True Then rrcd1.AddNew()
				
				rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
				
				rrcd1.Fields("IdGruppi").Value = rrcd0.Fields("IdGruppi").Value
				rrcd1.Fields("IdSottogruppi").Value = rrcd0.Fields("IdSottogruppi").Value
				rrcd1.Fields("gruppi").Value = rrcd0.Fields("gruppi").Value
				rrcd1.Fields("sottogruppi").Value = rrcd0.Fields("sottogruppi").Value
				rrcd1.Fields("dettagli").Value = rrcd0.Fields("dettagli").Value
				rrcd1.Fields("IdMacro").Value = rrcd0.Fields("IdMacro").Value
				rrcd1.Fields("Category").Value = rrcd0.Fields("Category").Value
				rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
				rrcd1.Fields("number1").Value = rrcd0.Fields("number1").Value
				rrcd1.Fields("BudgetItem").Value = rrcd0.Fields("BudgetItem").Value
				rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
				rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
				' Unlike the set-based insert, this path also copies IdQuadro.
				rrcd1.Fields("IdQuadro").Value = rrcd0.Fields("IdQuadro").Value
				rrcd1.Fields("IDAreaOng").Value = rrcd0.Fields("IDAreaOng").Value
				rrcd1.Fields("IDBilETS").Value = rrcd0.Fields("IDBilETS").Value
				rrcd1.Fields("IDEcon").Value = rrcd0.Fields("IDEcon").Value
				rrcd1.Fields("IDAreaBil").Value = rrcd0.Fields("IDAreaBil").Value
				rrcd1.Fields("IDBilCee").Value = rrcd0.Fields("IDBilCee").Value
				rrcd1.Fields("BExcl").Value = rrcd0.Fields("BExcl").Value
				rrcd1.Fields("CDir").Value = rrcd0.Fields("CDir").Value
				rrcd1.Fields("CFix").Value = rrcd0.Fields("CFix").Value
				
				
				rrcd1.Update()
				' If Update did not complete and the record is still in edit mode, the pending
				' change is discarded so Close and the next Open can proceed.
				If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
				rrcd1.Close()
				' If the next step would pass Maximum, for example through rounding, the bar
				' restarts from zero instead of getting an out-of-range value.
				If Prog + k > ImportaParziale.ProgressBar1.Maximum Then
					Prog = 0
				End If
				Prog = Prog + k
				ImportaParziale.ProgressBar1.Value = Prog
				rrcd0.MoveNext()
			Loop 
			rrcd0.Close()
			CnS.Close()
		End If
		
		
		
		' Each of these UPDATEs copies one column from the source row with the same IdGruppo. The
		' WHERE skips target rows whose source value is NULL or that have no source row, so target
		' values are never blanked.
		sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
		sSql = sSql & vbCrLf & " IdGruppi=(Select IdGruppi "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " WHERE NOT  (Select IdGruppi   "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
		' Only this first column update is also passed to SalvaInTxtComando before it runs.
		Call SalvaInTxtComando(sSql)
		
		CreaEseguiSpImport(sSql)
		sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
		sSql = sSql & vbCrLf & " idMacro=(Select idMacro "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " WHERE NOT  (Select idMacro   "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
		CreaEseguiSpImport(sSql)
		
		sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
		sSql = sSql & vbCrLf & " Category=(Select Category "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " WHERE NOT  (Select Category   "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
		CreaEseguiSpImport(sSql)
		
		sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
		sSql = sSql & vbCrLf & " Number=(Select Number "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " WHERE NOT  (Select Number   "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
		CreaEseguiSpImport(sSql)
		
		sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
		sSql = sSql & vbCrLf & " Number1=(Select Number1 "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " WHERE NOT  (Select Number1   "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
		CreaEseguiSpImport(sSql)
		
		sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
		sSql = sSql & vbCrLf & " BudgetItem=(Select BudgetItem "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " WHERE NOT  (Select BudgetItem   "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
		CreaEseguiSpImport(sSql)
		
		
		' The description columns Gruppi, Sottogruppi and Dettagli are refreshed only when the
		' client language is IT; otherwise the target keeps its own texts.
		If Id_LinguaClient = "IT" Then
			
			sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
			sSql = sSql & vbCrLf & " Gruppi=(Select Gruppi "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
			sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
			sSql = sSql & vbCrLf & " WHERE NOT  (Select Gruppi   "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
			sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
			CreaEseguiSpImport(sSql)
			
			sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
			sSql = sSql & vbCrLf & " Sottogruppi=(Select Sottogruppi "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
			sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
			sSql = sSql & vbCrLf & " WHERE NOT  (Select Sottogruppi   "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
			sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
			CreaEseguiSpImport(sSql)
			
			sSql = "UPDATE [" & DbOut & "].[dbo].[gruppicoge] SET"
			sSql = sSql & vbCrLf & " Dettagli=(Select Dettagli "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
			sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
			sSql = sSql & vbCrLf & " WHERE NOT  (Select Dettagli   "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
			sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo]) IS NULL"
			CreaEseguiSpImport(sSql)
			
		End If
		
		
		
		'** Cancellazione record orfani ***
		sSql = "DELETE FROM [" & DbOut & "].[dbo].[gruppicoge]  "
		' A target group is deleted only when it is absent at the source, unused by any target
		' Partitadoppia row, and not owned by the current sede.
		sSql = sSql & vbCrLf & " WHERE NOT Exists (Select IdGruppo "
		sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[gruppicoge]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		sSql = sSql & vbCrLf & " AND NOT Exists (Select IdGruppo   "
		sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Partitadoppia]"
		sSql = sSql & vbCrLf & " where IdGruppo =  [" & DbOut & "].[dbo].[gruppicoge].[IdGruppo])"
		' When IdSedeLocale is NULL this comparison is unknown in SQL, so such rows are kept as
		' well.
		sSql = sSql & vbCrLf & " AND NOT IdSedeLocale =  " & Id_SedeGlobale
		' Runs directly on cn rather than through CreaEseguiSpImport, so a failure here goes to
		' the errori handler.
		cn.Execute(sSql)
		Call AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Piano Dei Conti", "")
		
		
		Exit Sub
		
		errori: 
		MsgBox(Err.Description)
		' Resume Next continues with the statement after the failing one; nothing already executed
		' is rolled back.
		Resume Next
	End Sub
	''' <summary>
	''' Adds and refreshes reclassification rows keyed by the pair IdCodice and IDMacroContiCoge.
	''' </summary>
	Public Sub Import_GruppiCogeRiclCee(ByRef DbOut As String, ByRef DbSource As String)
		On Error GoTo errori
		Err.Clear()
		' At sede 1 the whole routine is skipped, including the AggiornaSynchro entry.
		If Id_SedeGlobale > 1 Then
			sSql = ""
			sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[GruppiCogeRiclCee] ("
			sSql = sSql & vbCrLf & "           IDMacro"
			sSql = sSql & vbCrLf & "           ,IdCodice"
			sSql = sSql & vbCrLf & "           ,Conto"
			sSql = sSql & vbCrLf & "           ,IDMacroContiCoge"
			sSql = sSql & vbCrLf & "           ,Ordine"
			sSql = sSql & vbCrLf & "           ,IdGroup"
			sSql = sSql & vbCrLf & "           ,IdGruppoC"
			sSql = sSql & vbCrLf & "           ,Ledger"
			sSql = sSql & vbCrLf & "           ,Master"
			sSql = sSql & vbCrLf & "           ,IdGruppoC1"
			sSql = sSql & vbCrLf & "           ,IdGruppoC2"
			sSql = sSql & vbCrLf & "           ,IdGruppoC3"
			sSql = sSql & vbCrLf & " )"
			
			sSql = sSql & vbCrLf & " SELECT "
			sSql = sSql & vbCrLf & "           IDMacro"
			sSql = sSql & vbCrLf & "           ,IdCodice"
			sSql = sSql & vbCrLf & "           ,Conto"
			sSql = sSql & vbCrLf & "           ,IDMacroContiCoge"
			sSql = sSql & vbCrLf & "           ,Ordine"
			sSql = sSql & vbCrLf & "           ,IdGroup"
			sSql = sSql & vbCrLf & "           ,IdGruppoC"
			sSql = sSql & vbCrLf & "           ,Ledger"
			sSql = sSql & vbCrLf & "           ,Master"
			sSql = sSql & vbCrLf & "           ,IdGruppoC1"
			sSql = sSql & vbCrLf & "           ,IdGruppoC2"
			sSql = sSql & vbCrLf & "           ,IdGruppoC3"
			
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[GruppiCogeRiclCee]"
			sSql = sSql & vbCrLf & " where "
			
			
			' The NOT EXISTS is the whole WHERE here, with no sede filter. A row is inserted only
			' if the target lacks the same IdCodice and IDMacroContiCoge pair.
			sSql = sSql & vbCrLf & " NOT Exists ( select IdCodice  "
			sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[GruppiCogeRiclCee]"
			sSql = sSql & vbCrLf & " where "
			sSql = sSql & vbCrLf & " IdCodice = [" & DbSource & "].[dbo].[GruppiCogeRiclCee].IdCodice"
			sSql = sSql & vbCrLf & " AND IDMacroContiCoge = [" & DbSource & "].[dbo].[GruppiCogeRiclCee].IDMacroContiCoge"
			sSql = sSql & vbCrLf & ")"
			CreaEseguiSpImport(sSql)
			
			' Conto takes MAX(Conto) over source rows sharing the key pair, so duplicate source
			' rows still yield the single value the assignment needs. Target rows with no match or
			' only NULL Conto keep their value.
			sSql = "UPDATE [" & DbOut & "].[dbo].[GruppiCogeRiclCee] SET"
			sSql = sSql & vbCrLf & " Conto=(Select MAX(Conto) "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[GruppiCogeRiclCee]"
			sSql = sSql & vbCrLf & " WHERE IdCodice = [" & DbOut & "].[dbo].[GruppiCogeRiclCee].IdCodice"
			sSql = sSql & vbCrLf & " AND IDMacroContiCoge = [" & DbOut & "].[dbo].[GruppiCogeRiclCee].IDMacroContiCoge)"
			sSql = sSql & vbCrLf & " WHERE NOT  (Select MAX(Conto)   "
			sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[GruppiCogeRiclCee]"
			sSql = sSql & vbCrLf & " WHERE IdCodice = [" & DbOut & "].[dbo].[GruppiCogeRiclCee].IdCodice"
			sSql = sSql & vbCrLf & " AND IDMacroContiCoge = [" & DbOut & "].[dbo].[GruppiCogeRiclCee].IDMacroContiCoge) IS NULL"
			CreaEseguiSpImport(sSql)
			' Logged after the insert and update; unlike gruppicoge, no orphan rows are deleted
			' for this table.
			Call AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Class Cee", "")
		End If
		
		Exit Sub
		
		errori: 
		MsgBox(Err.Description)
		Resume Next
	End Sub
End Module
