' Rebuilds the chart of accounts and the budget rows for this classification form, and guards the
' deletion of account groups. Aggiorna first drops budget rows whose budget figures are all zero
' and copies each row of the TempConti table into Conti under project 10000001. It then replaces
' nulls and refreshes group links in Conti, makes sure each IdMastro 4 account has a budget row in
' the report currency, and writes that row's revision total and first budget back to Conti. The
' shared recordsets rrcd0, rrcd1 and rrcd5 are reused across these steps, and the loops close
' rrcd1 and rrcd5 before opening them again. Execute_standard_Create and the two button handlers
' work through the same connection cn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Classificazione_coge
	Inherits System.Windows.Forms.Form
	
	Private Sub Aggiorna()
		
		' Runs ahead of the delete and the per-account lookups, which both use the table named by
		' F_TabBudget(Id_Progetto).
		Execute_Budget_Create()
		
		ProgressBar1.Visible = True
		
		Dim Valuta_base As Double
		' Valuta_base is the currency id used to look up and write each budget row. At the end it
		' also decides which budget column feeds FirstBudget.
		Valuta_base = F_ValutaReport(Id_Progetto)
		Dim Target_valuta As Double
		
		' A row is removed only when every approved, revised and per-period budget column is zero.
		' A row holding a figure in any of them survives and is matched again later by idconto and
		' idValuta.
		Tbloutput1 = "delete  from [" & F_TabBudget(Id_Progetto) & "]"
		
		Tbloutput1 = Tbloutput1 & " where "
		
		Tbloutput1 = Tbloutput1 & "  budgetapproved = 0  "
		
		Tbloutput1 = Tbloutput1 & " and  budgetrevised1 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and  budgetrevised2 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and  budgetrevised3 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and  budgetrevised4 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and  budgetrevised5 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_1_1 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_2_1 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_1_2 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_2_2 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_1_3 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_2_3 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_1_4 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_2_4 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_1_5 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_2_5 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_1_6 = 0  "
		
		Tbloutput1 = Tbloutput1 & " and budget_2_6 = 0  "
		
		EseguiSqlComm(Tbloutput1)
		
		tblinput1 = "TempConti" & NomePc
		
		rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcd0.EOF = True Then GoTo mancante2
		
		' MoveLast comes before RecordCount so that the keyset cursor reports the full row count
		' used for the progress step.
		rrcd0.MoveLast()
		
		Passo_attuale = 0
		
		' Progress step: with a bar maximum of 10000 and 8 rows, the bar starts at 1250 and Passi
		' becomes 1250, which is added once per row and clamped to the maximum. A single row sets
		' the bar to 5000 and leaves Passi at 1, and the loop then fills the bar at once.
		Passi = rrcd0.RecordCount
		If Passi = 1 Then
			ProgressBar1.Value = 5000
		Else
			ProgressBar1.Value = ProgressBar1.Maximum / Passi
			Passi = ProgressBar1.Maximum / Passi
		End If
		
		Dim dataora As Date
		dataora = Now
		
		rrcd0.MoveFirst()
		
		Target_valuta = Id_SedeGlobale
		Do Until rrcd0.EOF
			
			' From here errors are skipped and the next statement runs, so a failed Open, field
			' copy or Update for one row does not stop the loop.
			On Error Resume Next
			
			TblOutput = "select * from Conti where idprogetto = 10000001"
			
			' When the temp row has an idconto and a matching Conti row exists, control jumps to
			' trovato and the existing row is overwritten. With no match, or when IsNt holds for
			' idconto, an unfiltered recordset of project 10000001 is opened and a new row is
			' appended at mancante.
			If IsNt(rrcd0.Fields("idconto").Value) = False Then
				
				TblOutput = TblOutput & " and idconto=" & rrcd0.Fields("idconto").Value
				
				rrcd1.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				
				If rrcd1.EOF = True Then GoTo mancante
				
				rrcd1.MoveFirst()
				
				GoTo trovato
				
			Else
				
				rrcd1.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				
			End If
mancante: 
			ProgressBar1.Visible = True
			
			rrcd1.AddNew()
			
			' idsede is set here only on new rows. Existing rows keep their own value unless it is
			' null, which is checked below.
			rrcd1.Fields("idsede").Value = Id_SedeGlobale
trovato: 
			rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
			
			rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
			
			rrcd1.Fields("idprogetto").Value = 10000001
			
			rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppoCoge").Value
			
			' contoreport feeds idchiave, numeroconto and contoreport alike, so all three hold the
			' same report code.
			rrcd1.Fields("idchiave").Value = rrcd0.Fields("contoreport").Value
			
			rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
			
			rrcd1.Fields("category").Value = rrcd0.Fields("category").Value
			
			rrcd1.Fields("number").Value = rrcd0.Fields("number").Value
			
			rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
			
			' This second assignment replaces the descrizione copied just above, so the stored
			' description is the account name.
			rrcd1.Fields("descrizione").Value = rrcd0.Fields("nomeconto").Value
			
			rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
			
			rrcd1.Fields("Seleziona").Value = 0
			
			rrcd1.Fields("numeroconto").Value = rrcd0.Fields("contoreport").Value
			
			rrcd1.Fields("contoreport").Value = rrcd0.Fields("contoreport").Value
			
			If IsDBNull(rrcd1.Fields("idsede").Value) = True Then
				
				rrcd1.Fields("idsede").Value = Id_SedeGlobale
				
			End If
			
			rrcd1.Update()
			
			rrcd1.Close()
			
			' Passi equal to 1 marks the single-step case and jumps the bar straight to its
			' maximum.
			If Passi <> 1 Then
				
				Passo_attuale = Passo_attuale + Passi
				
				If Passo_attuale > ProgressBar1.Maximum Then
					
					Passo_attuale = ProgressBar1.Maximum
					
				End If
				
				ProgressBar1.Value = Passo_attuale
				
			Else
				
				ProgressBar1.Value = ProgressBar1.Maximum
				
			End If
			
			rrcd0.MoveNext()
			
		Loop 
		On Error Resume Next
		
		GiveIdConto()
		
		' These updates turn nulls into 0 in the quantity and amount columns of every Conti row,
		' not only those of project 10000001.
		sql = "update conti set Quant=0 WHERE Quant is null"
		
		cn.Execute(sql)
		
		sql = "update conti set Price=0 WHERE Price is null"
		
		cn.Execute(sql)
		
		sql = "update conti set FirstBudget=0 WHERE FirstBudget is null"
		
		cn.Execute(sql)
		
		sql = "update conti set Revisions=0 WHERE Revisions is null"
		
		cn.Execute(sql)
		
		sql = "update conti set BudgetEuro=0 WHERE BudgetEuro is null"
		
		cn.Execute(sql)
		
		' idmastro and idgruppi are refreshed from the gruppicoge row whose idgruppo equals the
		' account's idgruppocoge. Accounts whose group yields null keep their current values.
		sql = "update conti set idmastro = (select IdMacro from gruppicoge  where idgruppo = idgruppocoge) where not (select IdMacro from gruppicoge  where idgruppo = idgruppocoge) is null"
		
		cn.Execute(sql)
		
		sql = "update conti set idgruppi =(select IdGruppi from gruppicoge  where idgruppo = idgruppocoge) where not (select IdGruppi from gruppicoge  where idgruppo = idgruppocoge) is null"
		
		cn.Execute(sql)
		
		sql = "Select * from Conti  where "
		
		' Only IdMastro 4 accounts of project 10000001 get budget rows. An empty result skips
		' straight to closing the recordsets.
		sql = sql & vbCrLf & "  (IdProgetto = 10000001 " & " and IdMastro =  4) "
		
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcd1.EOF = True Then GoTo mancante2
		
		Passo_attuale = 0
		
		ProgressBar1.Value = 0
		
		' Same step calculation as the first loop, except that a single row starts the bar at 50.
		Passi = rrcd1.RecordCount
		If Passi = 1 Then
			ProgressBar1.Value = 50
		Else
			ProgressBar1.Value = ProgressBar1.Maximum / Passi
			Passi = ProgressBar1.Maximum / Passi
		End If
		
		rrcd1.MoveFirst()
		
		Do Until rrcd1.EOF
			
			' Accounts missing the report code, type, id or name get no budget row but still
			' advance the progress bar.
			If IsNt(rrcd1.Fields("contoreport").Value) Then
				GoTo salta
			End If
			
			If IsNt(rrcd1.Fields("IdTipoConto").Value) Then
				GoTo salta
			End If
			
			If IsNt(rrcd1.Fields("idconto").Value) Then
				GoTo salta
			End If
			
			If IsNt(rrcd1.Fields("nomeconto").Value) Then
				GoTo salta
			End If
			
			' Repeats the query's IdMastro filter.
			If Not rrcd1.Fields("Idmastro").Value = 4 Then GoTo prossimo
			
			Tbloutput1 = "Select * from " & F_TabBudget(Id_Progetto) & " where idconto =" & rrcd1.Fields("idconto").Value
			
			Tbloutput1 = Tbloutput1 & " and idValuta = " & Valuta_base
			
			' Only the first budget row matching this account and currency is used. If none
			' exists, a new one is created with every expense, euro expense, revision, budget,
			' contribution and quota column set to 0.
			rrcd5.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			If rrcd5.EOF Then
				
				rrcd5.AddNew()
				
				rrcd5.Fields("Expenses_1_1").Value = 0
				
				rrcd5.Fields("Expenses_2_1").Value = 0
				
				rrcd5.Fields("Expenses_1_2").Value = 0
				
				rrcd5.Fields("Expenses_2_2").Value = 0
				
				rrcd5.Fields("Expenses_1_3").Value = 0
				
				rrcd5.Fields("Expenses_2_3").Value = 0
				
				rrcd5.Fields("Expenses_1_4").Value = 0
				
				rrcd5.Fields("Expenses_2_4").Value = 0
				
				rrcd5.Fields("Expenses_1_5").Value = 0
				
				rrcd5.Fields("Expenses_2_5").Value = 0
				
				rrcd5.Fields("Expenses_1_6").Value = 0
				
				rrcd5.Fields("Expenses_2_6").Value = 0
				
				rrcd5.Fields("euroexpenses_1_1").Value = 0
				
				rrcd5.Fields("euroexpenses_2_1").Value = 0
				
				rrcd5.Fields("euroexpenses_1_2").Value = 0
				
				rrcd5.Fields("euroexpenses_2_2").Value = 0
				
				rrcd5.Fields("euroexpenses_1_3").Value = 0
				
				rrcd5.Fields("euroexpenses_2_3").Value = 0
				
				rrcd5.Fields("euroexpenses_1_4").Value = 0
				
				rrcd5.Fields("euroexpenses_2_4").Value = 0
				
				rrcd5.Fields("euroexpenses_1_5").Value = 0
				
				rrcd5.Fields("euroexpenses_2_5").Value = 0
				
				rrcd5.Fields("euroexpenses_1_6").Value = 0
				
				rrcd5.Fields("euroexpenses_2_6").Value = 0
				
				rrcd5.Fields("Revision1").Value = 0
				
				rrcd5.Fields("Revision2").Value = 0
				
				rrcd5.Fields("Revision3").Value = 0
				
				rrcd5.Fields("Revision4").Value = 0
				
				rrcd5.Fields("Revision5").Value = 0
				
				rrcd5.Fields("BudgetRevised1").Value = 0
				
				rrcd5.Fields("BudgetRevised2").Value = 0
				
				rrcd5.Fields("BudgetRevised3").Value = 0
				
				rrcd5.Fields("BudgetRevised4").Value = 0
				
				rrcd5.Fields("BudgetRevised5").Value = 0
				
				rrcd5.Fields("Budget_1_1").Value = 0
				
				rrcd5.Fields("Budget_2_1").Value = 0
				
				rrcd5.Fields("Budget_1_2").Value = 0
				
				rrcd5.Fields("Budget_2_2").Value = 0
				
				rrcd5.Fields("Budget_1_3").Value = 0
				
				rrcd5.Fields("Budget_2_3").Value = 0
				
				rrcd5.Fields("Budget_1_4").Value = 0
				
				rrcd5.Fields("Budget_2_4").Value = 0
				
				rrcd5.Fields("Budget_1_5").Value = 0
				
				rrcd5.Fields("Budget_2_5").Value = 0
				
				rrcd5.Fields("Budget_1_6").Value = 0
				
				rrcd5.Fields("Budget_2_6").Value = 0
				
				rrcd5.Fields("PContribution").Value = 0
				
				rrcd5.Fields("O_Contribution").Value = 0
				
				rrcd5.Fields("BudgetApproved").Value = 0
				
				rrcd5.Fields("BudgetProposal").Value = 0
				
				rrcd5.Fields("QuotaOng").Value = 0
				
				rrcd5.Fields("QuotaAltri").Value = 0
				
				rrcd5.Fields("QuotaTerzi").Value = 0
				
			Else
				
				rrcd5.MoveFirst()
				
			End If
			
			' Identifying fields are written on both new and existing rows, so the budget row
			' follows the account's current name and trimmed codes.
			rrcd5.Fields("IdValuta").Value = Valuta_base
			
			rrcd5.Fields("id").Value = Id_Progetto
			
			rrcd5.Fields("idconto").Value = rrcd1.Fields("idconto").Value
			
			rrcd5.Fields("nomeconto").Value = rrcd1.Fields("nomeconto").Value
			
			rrcd5.Fields("numeroconto").Value = Trim(rrcd1.Fields("numeroconto").Value)
			
			rrcd5.Fields("contoreport").Value = Trim(rrcd1.Fields("contoreport").Value)
			
			rrcd5.Fields("IdTipoConto").Value = rrcd1.Fields("IdTipoConto").Value
			
			On Error Resume Next
			
			rrcd5.Update()
			
			' Revisions becomes the sum of Revision1 to Revision5, so 100, 0, 50, 0 and 0 give
			' 150. The values come from the row just saved, so a newly created row gives 0.
			rrcd1.Fields("Revisions").Value = rrcd5.Fields("Revision1").Value
			
			rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision2").Value
			
			rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision3").Value
			
			rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision4").Value
			
			rrcd1.Fields("Revisions").Value = rrcd1.Fields("Revisions").Value + rrcd5.Fields("Revision5").Value
			
			' When Valuta_base is 1001, FirstBudget takes BudgetApproved; any other currency takes
			' BudgetProposal.
			If Valuta_base = 1001 Then
				
				rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetApproved").Value
				
			Else
				
				rrcd1.Fields("FirstBudget").Value = rrcd5.Fields("BudgetProposal").Value
				
			End If
			
			rrcd1.Update()
			
			rrcd5.Close()
salta: 
prossimo: 
			If Passi <> 1 Then
				
				Passo_attuale = Passo_attuale + Passi
				
				If Passo_attuale > ProgressBar1.Maximum Then
					
					Passo_attuale = ProgressBar1.Maximum
					
				End If
				
				ProgressBar1.Value = Passo_attuale
				
			Else
				
				ProgressBar1.Value = ProgressBar1.Maximum
				
			End If
			
			rrcd1.MoveNext()
			
		Loop 
		On Error Resume Next
' The empty-table exits and the normal end both arrive here to release the shared recordsets.
mancante2: 
		Close_rrcd()
		
	End Sub
	''' <summary>
	''' Looks up the funder given by Id_linea_finanziatore and builds a table name from its Type
	''' value followed by Conti. That table is created through CreaTabellaStd only when TrovaTabella
	''' reports it missing. An unknown funder closes rrcd0 and returns without creating anything.
	''' </summary>
	Public Sub Execute_standard_Create()
		
		TblInput = "select * from Finanziatore where Finanziatore.IdFinanziatore = "
		
		TblInput = TblInput & Id_linea_finanziatore
		
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcd0.EOF = True Then
			
			rrcd0.Close()
			
			Exit Sub
			
		End If
		
		rrcd0.MoveFirst()
		
		Tbloutput1 = rrcd0.Fields("Type").Value & "Conti"
		
		rrcd0.Close()
		
		Stringa_passaggio = Tbloutput1
		
		If TrovaTabella(Stringa_passaggio) = False Then
			
			CreaTabellaStd((Tbloutput1))
			
		End If
		
		Close_rrcd()
		
	End Sub
	''' <summary>
	''' Prepares the form for a new entry. It refreshes the view, resets N_riga, copies IdGruppo
	''' into Stringa, clears the number and item boxes, runs the Dettagli enter handler directly and
	''' moves focus to DCQuadroBil.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		Visualizza()
		
		N_riga = 0
		
		Stringa = IdGruppo
		
		Number1.Text = ""
		
		Budgetitem.Text = ""
		
		Dettagli_Enter(Dettagli, New System.EventArgs())
		
		DCQuadroBil.Focus()
		
	End Sub
	
	''' <summary>
	''' Deletes the selected account group after confirmation. It refuses with S_DatoUsato while any
	''' Conti row still uses the group through idgruppocoge, or any partitadoppia row through
	''' idgruppo.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		
		If DataGrid1.Rows.Count = 0 OrElse DataGrid1.CurrentRow Is Nothing Then Exit Sub
		
		If Not MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Exit Sub
		
		Dim cn1 As ADODB.Connection
		
		cn1 = New ADODB.Connection
		
		Dim Riga As Integer
		
		Riga = DataGrid1.CurrentRow.Index
		
		' The Conti check matches on the grid row's first cell, while the partitadoppia check and
		' the delete use its IdAutonumber cell.
		rrcd1.Open("select * from conti where idgruppocoge = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcd1.EOF = False Then
			
			MsgBox(S_DatoUsato)
			
			rrcd1.Close()
			
			Exit Sub
			
		End If
		
		rrcd1.Close()
		
		rrcd1.Open("select * from partitadoppia where idgruppo = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcd1.EOF = False Then
			
			MsgBox(S_DatoUsato)
			
			rrcd1.Close()
			
			Exit Sub
			
		End If
		
		rrcd1.Close()
		
		sql = "delete from gruppicoge where idautonumber =" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
		
		EseguiSqlComm(sql)
		
		Ridimensiona()
		
		Azzera()
		
	End Sub
	
End Class
