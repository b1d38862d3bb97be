' Three button handlers overwrite descriptive text in chart-of-accounts and balance-sheet tables
' with English, Portuguese or Spanish text from the Dizionario table, and a fourth closes the
' form. Each translation handler asks for confirmation, derives two prefix lengths from
' Mastro_lungo and Conto_lungo, calls Close_rrcd, then runs a fixed sequence of correlated UPDATE
' statements on the shared connection cn. Each statement is built in the shared sql variable.
' Dizionario rows are chosen by Nometabella plus either BudgetItem or ID. Errors are reported and
' logged, and execution then carries on with the next statement.
Partial Friend Class Dialog
	Inherits System.Windows.Forms.Form
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Dim i As Long
		Dim f As Long
		' Asks whether to load the English translation; answering No returns before any table is
		' touched.
		If MsgBox("Vuoi caricare la traduzione in inglese?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		' f is the length of the master-level prefix of a BudgetItem; i adds the account length
		' and one more character, e.g. Mastro_lungo 2 and Conto_lungo 3 give f = 2 and i = 6.
		f = Mastro_lungo
		i = f + Conto_lungo + 1
		' Called before the error handler is installed, so a failure here is not caught by Errore.
		Call Close_rrcd()
		' From here every runtime error jumps to Errore, which resumes at the statement after the
		' failing one, so one bad UPDATE does not stop the others.
		On Error GoTo Errore
		
		
		
		' The WHERE repeats the subquery so rows with no Dizionario entry, or a null translation,
		' keep their current text instead of becoming NULL; Left truncates the translation to 50
		' characters.
		sql = " UPDATE GruppiCoge SET dettagli = (Select  Left(Inglese,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem)"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem) IS NULL"
		cn.Execute(sql)
		
		
		' Gruppi is looked up by the first f characters of BudgetItem, so with f = 2 every row
		' whose BudgetItem starts with the same two characters gets the same master-level text.
		sql = " UPDATE GruppiCoge SET Gruppi = (Select  Left(Inglese,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(f) & ") )"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(f) & ") ) IS NULL"
		cn.Execute(sql)
		
		' Sottogruppi uses the longer i-character prefix, so the match is one level below the
		' master prefix used for Gruppi.
		sql = " UPDATE GruppiCoge SET Sottogruppi = (Select  Left(Inglese,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem =  Left(Gruppicoge.BudgetItem," & CStr(i) & "))"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(i) & ") ) IS NULL"
		cn.Execute(sql)
		
		' Accounts are matched through ContoReport rather than through a BudgetItem column of
		' their own.
		sql = " UPDATE conti SET NomeConto = (Select  Left(Inglese,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport)"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport) IS NULL"
		cn.Execute(sql)
		
		
		sql = " UPDATE contiTitoli SET Titolo = (Select  Left(Inglese,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem)"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem) IS NULL"
		cn.Execute(sql)
		

		' Max picks one value when several BilCee entries share an Id, keeping the subquery
		' scalar; unlike the other updates, the text is not cut to 50 characters.
		sql = " UPDATE GruppiCogeRiclCee SET  Conto= (Select Max(Inglese) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber)"
		sql = sql & " WHERE NOT (Select Max(Inglese) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber) IS NULL"
		cn.Execute(sql)
		
		' From here on, entries are matched by numeric ID against the target table's key rather
		' than by BudgetItem.
		sql = " UPDATE macroconticoge SET  Natura= (Select  Left(Inglese,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro)"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro) IS NULL"
		cn.Execute(sql)
		


		sql = " UPDATE AreeBilanci SET  Descrizione= (Select  Left(Inglese,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil)"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil) IS NULL"
		cn.Execute(sql)
		
		
		' Copies BudgetItem into ID for OrdineBilancio entries so the next UPDATE, which matches
		' on ID = idMacro, can find them; it must run first, and entries with a null BudgetItem
		' keep their existing ID.
		sql = "Update Dizionario set ID = Budgetitem where  Nometabella = 'OrdineBilancio'"
		sql = sql & " AND NOT Budgetitem IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE OrdineBilancio SET  Natura= (Select  Left(Inglese,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro)"
		sql = sql & " WHERE NOT (Select  Left(Inglese,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro) IS NULL"
		cn.Execute(sql)
		' Runs after all the updates; because errors resume, it is reached even when some earlier
		' statements failed.
		TraduciBilCeeEN()
		Exit Sub
' Shows the error, hands the SQL text that failed to SalvaInTxtComando, and resumes with the
' statement after the one that raised the error.
Errore: 
		MsgBox(Err.Description)
		Call SalvaInTxtComando(sql)
		Resume Next
	End Sub
	
	
	''' <summary>
	''' Same sequence as the English handler, but it reads the Portoghese column. It does not copy
	''' BudgetItem into ID for OrdineBilancio and calls no follow-up routine.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim i As Long
		Dim f As Long
		If MsgBox("Vuoi caricare la traduzione in portoghese?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		f = Mastro_lungo
		i = f + Conto_lungo + 1
		Call Close_rrcd()
		On Error GoTo Errore

		sql = " UPDATE GruppiCoge SET dettagli = (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem)"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem) IS NULL"
		cn.Execute(sql)
		
		
		sql = " UPDATE GruppiCoge SET Gruppi = (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(f) & ") )"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(f) & ") ) IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE GruppiCoge SET Sottogruppi = (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem =  Left(Gruppicoge.BudgetItem," & CStr(i) & "))"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(i) & ") ) IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE conti SET NomeConto = (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport)"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport) IS NULL"
		cn.Execute(sql)
		
		
		sql = " UPDATE contiTitoli SET Titolo = (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem)"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem) IS NULL"
		cn.Execute(sql)
		

		' Max collapses several matching BilCee entries into one untruncated value, as in the
		' English handler.
		sql = " UPDATE GruppiCogeRiclCee SET  Conto= (Select Max(Portoghese) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber)"
		sql = sql & " WHERE NOT (Select Max(Portoghese) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber) IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE macroconticoge SET  Natura= (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro)"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro) IS NULL"
		cn.Execute(sql)

		sql = " UPDATE AreeBilanci SET  Descrizione= (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil)"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil) IS NULL"
		cn.Execute(sql)
		
		' Matches on ID = idMacro using whatever ID values Dizionario already holds, since this
		' handler does not copy BudgetItem into ID first.
		sql = " UPDATE OrdineBilancio SET  Natura= (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro)"
		sql = sql & " WHERE NOT (Select  Left(Portoghese,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro) IS NULL"
		cn.Execute(sql)

		Exit Sub
' Same error handling: report, log the SQL text, continue with the next statement.
Errore: 
		MsgBox(Err.Description)
		Call SalvaInTxtComando(sql)
		Resume Next
	End Sub
	
	
	''' <summary>
	''' Closes the dialog without touching the database.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	''' <summary>
	''' Same sequence as the Portuguese handler, but it reads the Spagnolo column, with the same
	''' prefix lengths f and i derived from Mastro_lungo and Conto_lungo.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		Dim i As Long
		Dim f As Long
		If MsgBox("Vuoi caricare la traduzione in spagnolo?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		f = Mastro_lungo
		i = f + Conto_lungo + 1
		Call Close_rrcd()
		On Error GoTo Errore
		
		sql = " UPDATE GruppiCoge SET dettagli = (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem)"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'GruppiCoge' and BudgetItem = GruppiCoge.budgetItem) IS NULL"
		cn.Execute(sql)
		
		
		sql = " UPDATE GruppiCoge SET Gruppi = (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(f) & ") )"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'GruppiCogeMastro' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(f) & ") ) IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE GruppiCoge SET Sottogruppi = (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem =  Left(Gruppicoge.BudgetItem," & CStr(i) & "))"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'GruppiCogeSConto' and budgetItem = Left(Gruppicoge.BudgetItem," & CStr(i) & ") ) IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE conti SET NomeConto = (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport)"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'Conti' and BudgetItem = Conti.ContoReport) IS NULL"
		cn.Execute(sql)
		
		
		sql = " UPDATE contiTitoli SET Titolo = (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem)"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'ContiTitoli' and BudgetItem = ContiTitoli.budgetItem) IS NULL"
		cn.Execute(sql)
		

		' Max keeps the subquery to a single value when several BilCee entries share an Id.
		sql = " UPDATE GruppiCogeRiclCee SET  Conto= (Select Max(Spagnolo) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber)"
		sql = sql & " WHERE NOT (Select Max(Spagnolo) from Dizionario where Nometabella = 'BilCee' and Id = GruppiCogeRiclCee.IdAutonumber) IS NULL"
		cn.Execute(sql)
		
		sql = " UPDATE macroconticoge SET  Natura= (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro)"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'macroconticoge' and ID = macroconticoge.IdMacro) IS NULL"
		cn.Execute(sql)

		sql = " UPDATE AreeBilanci SET  Descrizione= (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil)"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'AreeBilanci' and ID = AreeBilanci.IdAreaBil) IS NULL"
		cn.Execute(sql)
		
		
		' As in the Portuguese handler, it relies on ID values already present in Dizionario for
		' OrdineBilancio entries.
		sql = " UPDATE OrdineBilancio SET  Natura= (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro)"
		sql = sql & " WHERE NOT (Select   Left(Spagnolo,50) from Dizionario where Nometabella = 'OrdineBilancio' and ID = OrdineBilancio.idMacro) IS NULL"
		cn.Execute(sql)
		Exit Sub
' Reports the error, passes the failing SQL text to SalvaInTxtComando and resumes, so any later
' statements still run.
Errore: 
		MsgBox(Err.Description)
		Call SalvaInTxtComando(sql)
		Resume Next
	End Sub
End Class
