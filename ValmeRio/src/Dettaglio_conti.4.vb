' Keeps the account table conti in line with the balance-sheet areas stored in AreaBilOng, and
' guards the form's close against accounts that have no group. Aggiorna_idAreaBilaOng first copies
' group and macro codes from gruppicoge onto the accounts and rewrites the fixed areebilanci list.
' It then rebuilds AreaBilOng for project 10000001 with an ordered chain of rule inserts and fills
' gaps for other projects, and finally overrides areas row by row. Every step shares the
' form-level sql string, the rrcd1 recordset, the connection cn and the ProgressBar1 counters
' Passi and passi_attuale, so rrcd1 must be closed before its next Open. Command2_Click checks the
' per-computer tempConti table before letting the form close.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Dettaglio_conti
	Inherits System.Windows.Forms.Form
	
	Private Sub Aggiorna_idAreaBilaOng()
		
		' Any runtime error jumps to ErrorHandler, which resumes at the statement after the
		' failing one, so a failed query or update is skipped and the later steps still run.
		On Error GoTo ErrorHandler
		
		' Reads the distinct combinations of account group, gruppi code and macro code; when
		' IsNt(Id_Progetto) is false only that project's accounts are read, otherwise the accounts
		' of every project are grouped together.
		sql = "select "
		sql = sql & vbCrLf & " conti.IdGruppoCoge,gruppicoge.idgruppi, gruppicoge.idmacro"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " inner join gruppicoge"
		sql = sql & vbCrLf & " on gruppicoge.idgruppo = conti.idgruppocoge"
		If Not IsNt(Id_Progetto) Then
			sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
		End If
		sql = sql & vbCrLf & " group by"
		sql = sql & vbCrLf & " conti.IdGruppoCoge,gruppicoge.idgruppi, gruppicoge.idmacro"
		
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			' MoveLast walks to the end so RecordCount covers every row before the step size is
			' computed; MoveFirst then rewinds for the loop.
			rrcd1.MoveLast()
			passi_attuale = 0
			ProgressBar1.Visible = True
			' Errors in the two step lines are skipped; with ProgressBar1.Maximum 100 and 8 rows,
			' Passi becomes 12.5 per row.
			On Error Resume Next
			Passi = rrcd1.RecordCount
			Passi = ProgressBar1.Maximum / Passi
			On Error GoTo ErrorHandler
			rrcd1.MoveFirst()
			Do While Not rrcd1.EOF
				' Both updates are keyed on IdGruppoCoge alone, so they change every account in
				' that group, whatever its project. idgruppi is written as quoted text and
				' idmastro as a bare number.
				If Not IsNt(rrcd1.Fields("IdGruppi").Value) And Not IsNt(rrcd1.Fields("IdGruppoCoge").Value) Then
					sql = "update conti set idgruppi = '" & rrcd1.Fields("IdGruppi").Value & "'"
					sql = sql & vbCrLf & " where conti.IdGruppoCoge=" & rrcd1.Fields("IdGruppoCoge").Value
					EseguiSqlComm(sql)
				End If
				If Not IsNt(rrcd1.Fields("IdMacro").Value) And Not IsNt(rrcd1.Fields("IdGruppoCoge").Value) Then
					sql = "update conti set idmastro = " & rrcd1.Fields("IdMacro").Value
					sql = sql & vbCrLf & " where conti.IdGruppoCoge=" & rrcd1.Fields("IdGruppoCoge").Value
					EseguiSqlComm(sql)
				End If
				' The bar wraps rather than overflowing: with Maximum 100 and Passi 40 the values
				' run 40, 80, then 80+40 exceeds 100, so it restarts at 0 and shows 40.
				If passi_attuale + Passi > ProgressBar1.Maximum Then passi_attuale = 0
				passi_attuale = passi_attuale + Passi
				ProgressBar1.Value = passi_attuale
				rrcd1.MoveNext()
			Loop 
			
		End If
		rrcd1.Close()
		
		' Each of areas 0 to 5 is opened by id and added only if missing, but its description is
		' set in both cases, so existing rows get their text rewritten.
		With rrcd1
			.Open("select * from areebilanci where IdAreaBil = 0")
			If .EOF Then
				.AddNew()
				.Fields("idareabil").Value = 0
			End If
			.Fields("descrizione").Value = "Voci Patrimoniali"
			.Update()
			.Close()
			
			.Open("select * from areebilanci where IdAreaBil = 1")
			If .EOF Then
				.AddNew()
				.Fields("idareabil").Value = 1
			End If
			.Fields("descrizione").Value = "Attività Tipiche"
			.Update()
			.Close()
			
			.Open("select * from areebilanci where IdAreaBil = 2")
			If .EOF Then
				.AddNew()
				.Fields("idareabil").Value = 2
			End If
			.Fields("descrizione").Value = "Attività Promozionali e di raccolta fondi"
			.Update()
			.Close()
			
			.Open("select * from areebilanci where IdAreaBil = 3")
			If .EOF Then
				.AddNew()
				.Fields("idareabil").Value = 3
			End If
			.Fields("descrizione").Value = "Attività Accessorie"
			.Update()
			.Close()
			
			.Open("select * from areebilanci where IdAreaBil = 4")
			If .EOF Then
				.AddNew()
				.Fields("idareabil").Value = 4
			End If
			.Fields("descrizione").Value = "Oneri/Proventi Finanziari e Patrimoniali Correnti e Straordinari"
			.Update()
			.Close()
			
			.Open("select * from areebilanci where IdAreaBil = 5")
			If .EOF Then
				.AddNew()
				.Fields("idareabil").Value = 5
			End If
			.Fields("descrizione").Value = "Oneri di supporto generale"
			.Update()
			.Close()
			
			' Area 6 is removed if present; Delete acts on the current record only, so just the
			' first matching row goes.
			.Open("select * from areebilanci where IdAreaBil = 6")
			If Not .EOF Then
				.Delete()
			End If
			.Close()
		End With
		
		' Recomputes idgruppi for project 10000001 through a correlated subquery on gruppicoge; an
		' account whose group has no gruppicoge row gets null and then matches none of the group
		' rules below.
		sql = "update conti set idgruppi= (select idgruppi from gruppicoge GC where GC.idgruppo=conti.idgruppocoge)"
		sql = sql & vbCrLf & " where idprogetto = 10000001"
		EseguiSqlComm(sql)
		
		' Clears the existing mappings of project 10000001 so the rule chain below rebuilds them
		' from scratch; mappings of other projects are kept.
		sql = "delete from Areabilong where exists"
		sql = sql & vbCrLf & " (select idconto from  conti where conti.idconto = AreaBilOng.idconto  "
		sql = sql & vbCrLf & " and conti.idprogetto =10000001 )"
		EseguiSqlComm(sql)
		
		' Projects numbered above 10000001 take their area from areabilprogetti, and only for
		' accounts that have no mapping yet.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " inner join areabilprogetti on areabilprogetti.idprogetto= conti.idprogetto"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto >10000001 and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		' From here each insert skips accounts already mapped, so the first rule an account
		' matches wins and the order of these statements decides the area. A LIKE pattern without
		' % is an exact match, so 'A.1.1' does not catch 'A.1.10'.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 1"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'A.1.1') and (conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 2"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'A.1.2') and (conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		
		' Group A.1.3 goes to area 2 like A.1.2.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 2"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'A.1.3') and (conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		' Here 'A.2', 'A.3' and 'A.4' are exact matches, so a code like 'A.2.1' is not caught and
		' falls through to later rules.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 3"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'A.1.4' or conti.idgruppi like 'A.2' or conti.idgruppi like 'A.3' or conti.idgruppi like 'A.4') and (conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 4"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'A.5') and (conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		
		' From this rule on, the patterns end in % and match by prefix, and idmastro 4 is accepted
		' as well as 1.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 4"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'E.2%') and (conti.idmastro = 4 or conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 4"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'D.1%') and (conti.idmastro = 4 or conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 4"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		
		' This rule has no project filter: any project's account with idmastro 2 or 3 and no
		' mapping yet goes to area 0.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 0"
		sql = sql & vbCrLf & " from conti where "
		sql = sql & vbCrLf & " conti.idmastro between 2 and 3"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		' Catch-all for the rest of project 10000001 with idmastro 1 or 4. For example, a 'B.3'
		' account with idmastro 4 matches no earlier rule and gets 5, while a 'C.2' account with
		' idmastro 1 already got 4 and is skipped.
		sql = "insert into "
		sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
		sql = sql & vbCrLf & " select "
		sql = sql & vbCrLf & " conti.idconto,"
		sql = sql & vbCrLf & " 5"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idmastro = 4 or conti.idmastro = 1)"
		sql = sql & vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
		EseguiSqlComm(sql)
		
		' For each account of Id_Progetto, the area inserted above is overwritten with F_IdAreaBil
		' of the row's project; an account with no AreaBilOng row is not affected, because this is
		' an update.
		sql = "select "
		sql = sql & vbCrLf & " *"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where idprogetto =" & Id_Progetto
		
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			rrcd1.MoveLast()
			passi_attuale = 0
			ProgressBar1.Visible = True
			On Error Resume Next
			Passi = rrcd1.RecordCount
			Passi = ProgressBar1.Maximum / Passi
			On Error GoTo ErrorHandler
			rrcd1.MoveFirst()
			Do While Not rrcd1.EOF
				sql = "update  "
				sql = sql & vbCrLf & " AreaBilOng set idareabil = " & F_IdAreaBil(rrcd1.Fields("idprogetto").Value)
				sql = sql & vbCrLf & " where "
				sql = sql & vbCrLf & " idconto = " & rrcd1.Fields("idconto").Value
				
				EseguiSqlComm(sql)
				
				passi_attuale = passi_attuale + Passi
				' Unlike the first loop, this one clamps at Maximum instead of wrapping back to 0.
				If passi_attuale > ProgressBar1.Maximum Then passi_attuale = ProgressBar1.Maximum
				ProgressBar1.Value = passi_attuale
				rrcd1.MoveNext()
				
			Loop 
		End If
		rrcd1.Close()
		
		'Settori
		
		sql = "select "
		' Reapplies area 4 to the E.2, D.1 and C accounts of project 10000001 after the
		' per-project pass, which may have changed them.
		sql = sql & vbCrLf & " *"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and (conti.idgruppi like 'E.2%' or conti.idgruppi like 'D.1%' or conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"
		
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			rrcd1.MoveLast()
			passi_attuale = 0
			ProgressBar1.Visible = True
			On Error Resume Next
			Passi = rrcd1.RecordCount
			Passi = ProgressBar1.Maximum / Passi
			On Error GoTo ErrorHandler
			rrcd1.MoveFirst()
			Do While Not rrcd1.EOF
				
				sql = "update  "
				sql = sql & vbCrLf & " AreaBilOng set idareabil = 4"
				sql = sql & vbCrLf & " where "
				sql = sql & vbCrLf & " idconto = " & rrcd1.Fields("idconto").Value
				
				EseguiSqlComm(sql)
				
				passi_attuale = passi_attuale + Passi
				If passi_attuale > ProgressBar1.Maximum Then passi_attuale = ProgressBar1.Maximum
				ProgressBar1.Value = passi_attuale
				rrcd1.MoveNext()
				
			Loop 
		End If
		rrcd1.Close()
		
		' Sets area 5 on the remaining project 10000001 accounts with idmastro 1 or 4. An account
		' with a null idgruppi makes the NOT expression unknown, so it is not selected.
		sql = "select "
		sql = sql & vbCrLf & " *"
		sql = sql & vbCrLf & " from conti"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " conti.idprogetto =10000001 "
		sql = sql & vbCrLf & " and not (conti.idgruppi like 'E.2%' or conti.idgruppi like 'D.1%' or conti.idgruppi like 'C%' or conti.idgruppi like 'A.%') and (conti.idmastro = 4 or conti.idmastro = 1)"
		
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			rrcd1.MoveLast()
			passi_attuale = 0
			ProgressBar1.Visible = True
			On Error Resume Next
			Passi = rrcd1.RecordCount
			Passi = ProgressBar1.Maximum / Passi
			On Error GoTo ErrorHandler
			rrcd1.MoveFirst()
			Do While Not rrcd1.EOF
				
				sql = "update  "
				sql = sql & vbCrLf & " AreaBilOng set idareabil = 5"
				sql = sql & vbCrLf & " where "
				sql = sql & vbCrLf & " idconto = " & rrcd1.Fields("idconto").Value
				
				EseguiSqlComm(sql)
				
				passi_attuale = passi_attuale + Passi
				If passi_attuale > ProgressBar1.Maximum Then passi_attuale = ProgressBar1.Maximum
				ProgressBar1.Value = passi_attuale
				rrcd1.MoveNext()
				
			Loop 
		End If
		rrcd1.Close()
		
		' Leaves before the handler label so normal completion does not run Resume Next.
		Exit Sub
ErrorHandler: 
		Resume Next
	End Sub
	
	''' <summary>
	''' Closes the form unless the temporary accounts table, named per computer with NomePc, still
	''' holds accounts without a group and the user chooses to stay.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' se ci stanno conti non riconosciuti ferma tutto
		sql = "select *  from tempConti" & NomePc
		' A group of 0 or null counts as unrecognised; Number > '' excludes both empty and null
		' numbers, so blank rows do not block closing.
		sql = sql & vbCrLf & " WHERE (idgruppocoge = 0 or idgruppocoge is null) and Number > ''"
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			ITA = "Vuoi uscire senza salvare?"
			ENG = "You are closing and I will not save data, should I proceed?"
			ESP = "Usted está cerrando y los valores no fueron svaed, debo proceder?"
			POR = "Você está fechando e valores não foram svaed, devo proceder?"
			FRA = "Vous fermez et les valeurs étiez pas svaed, dois-je procéder?"
			' Answering No keeps the form open, restores the cursor and closes rrcd1 so the
			' recordset can be reopened on the next click.
			If MsgBox(S_MancaPdC() & vbCrLf & S_Ask(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
				Cursor = System.Windows.Forms.Cursors.Default
				Keyboard_PRESS(13)
				rrcd1.Close()
				Exit Sub
			Else
				' Answering Yes closes without further checks; when IsLd reports
				' ImportaBudgetDaXls as loaded, its Command2 button is disabled first.
				If IsLd("importabudgetdaxls") Then ImportaBudgetDaXls.Command2.Enabled = False
				rrcd1.Close()
				Me.Close()
				Exit Sub
			End If
		End If
		rrcd1.Close()
		
		' Reached only when no unrecognised accounts exist; errors raised while closing are
		' ignored.
		Cursor = System.Windows.Forms.Cursors.AppStarting
		On Error Resume Next
		Me.Close()
	End Sub
End Class
