' Stages an Excel bookkeeping sheet in the table ContabilitaProgettoXls, turns its text columns
' (project, budget item, counter-account, currency, badge) into ids, shows the result in DataGrid2
' and, on request, posts each complete row to PartitaDoppia as two opposite records. Load drops
' and recreates the table, passes the chosen file to Importa_ExcelPD, then runs AggiornaValori and
' Ridimensiona. Choosing a branch in DCSede stores it in C_Sede and reruns both, and Command1 runs
' Spese. Spese reads the rows from the grid, not from the table, and deletes each staged row once
' both of its records are saved, so the rows left in the grid afterwards are the ones not posted,
' and closing the form exports them to a workbook. The methods share the recordsets rrcd0, rrcd1,
' rrcd10, rrcd11 and rrcd20 on connection cn, so each loop opens, walks and closes them in turn.
#Region "Imports"

#End Region

Friend Class ImportaDaFileXlsPd
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Command2 deletes the staging row whose id equals this value.
	''' </summary>
	Dim nr_record As Integer
	''' <summary>
	''' Recreated from cs on every Ridimensiona call and used only to load the grid's DataTable.
	''' </summary>
	Dim Command02 As New SqlClient.SqlCommand
	Dim PosDgv2 As Integer
	Dim PosStart2 As Integer
	''' <summary>
	''' Keeps the text of the last query that filled DataGrid2.
	''' </summary>
	Dim StringaExportDataGrid2 As String
	Dim C_Conto As Integer
	Dim C_contoCp As Integer
	''' <summary>
	''' Branch picked in DCSede. AggiornaValori writes it into idsedeamm, and Spese uses it as the
	''' competence branch of rows whose project is 10000001. Command1 refuses to import while IsNt
	''' holds for it.
	''' </summary>
	Dim C_Sede As Double
	''' <summary>
	''' Branch written by the previous AggiornaValori run, so a later choice can overwrite the rows
	''' that the earlier choice filled.
	''' </summary>
	Dim C_SedePrec As Double
	Dim C_idgruppo1 As Double
	Dim C_idgruppo2 As Double
	Dim C_idgruppo3 As Double
	''' <summary>
	''' Progress step per record, ProgressBar1.Maximum divided by the record count. In Spese it
	''' briefly holds the grid row count before being turned into a step.
	''' </summary>
	Dim Passi As Double
	''' <summary>
	''' Running progress value in Spese, capped at ProgressBar1.Maximum.
	''' </summary>
	Dim Passo_attuale As Double
	Dim C_cash As Integer
	Dim C_bank As Integer
	Dim C_Trasf As Integer
	Dim C_Terzi As Double

	Dim C_spese As Double
	Dim D_cash As Double
	Dim D_bank As Double
	Dim D_Invii As Double
	Dim D_Trans As Double
	''' <summary>
	''' Account id that Inserisci_transf compares with the counter-account and that AggiornaTabella
	''' writes as IdConto on "cambi" rows.
	''' </summary>
	Dim D_Trasf As Double
	Dim D_Terzi As Double
	Dim C_Field As Double
	Dim iii As Integer
	''' <summary>
	''' Progress position shared by every loop in AggiornaValori and AggiornaTabella. Each loop
	''' resets it to 0 before walking its own recordset.
	''' </summary>
	Dim Absolute_Position As Decimal
	Dim C_pcontribution As Double
	Dim comodoConto As Integer
	Dim ValutaCaricata As String
	Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")


	''' <summary>
	''' Resolves every id column of the staging table from the sheet's text columns, in an order
	''' that matters. Amounts are normalised first. All ids are reset, then projects are matched,
	''' dates are repaired, budget items are turned into accounts (this lookup filters on the
	''' idprogetto set just before), then counter-accounts and currencies are matched. Badges are
	''' turned into contacts, whose account replaces the one taken from the budget item. The branch
	''' is applied last. Each lookup loops once per distinct text value and updates all rows sharing
	''' it with one UPDATE.
	''' </summary>
	Private Sub AggiornaValori()

		' Nulls become 0 first so that the delete below also removes rows whose currency amounts
		' were blank. Rows whose euro columns are null survive the delete, because null = 0 is not
		' true in SQL.
		EseguiSqlComm("update ContabilitaProgettoXls set importoprelievi =0 where importoprelievi is null")
		EseguiSqlComm("update ContabilitaProgettoXls set importodepositi =0 where importodepositi is null")
		EseguiSqlComm("delete  from ContabilitaProgettoXls where importodepositi =0 and importoprelievi = 0 and eurodepositi=0 and europrelievi =0")

		ProgressBar1.Enabled = True
		ProgressBar1.Visible = True

		Close_rrcd()

		' Every id goes back to 0, so a rerun after a branch change resolves everything again from
		' the sheet text instead of keeping old matches. A row with no match keeps 0.
		EseguiSqlComm("update contabilitaprogettoXls set idprogetto = 0")
		EseguiSqlComm("update contabilitaprogettoXls set idcontocp = 0")
		EseguiSqlComm("update contabilitaprogettoXls set idconto = 0")
		EseguiSqlComm("update contabilitaprogettoXls set idcontatto = 0")

		EseguiSqlComm("update contabilitaprogettoXls set idValuta = 0")

		TblInput = "Select "
		TblInput += " ProgettoXls"
		TblInput += " From "
		TblInput += " ContabilitaProgettoXls"
		TblInput += " group By"
		TblInput += " ProgettoXls"


		' Grouping gives one record per distinct project text. Under ADO, cursor type 1 is keyset
		' and lock type 2 is pessimistic, which lets RecordCount be read after MoveLast.
		rrcd0.Open(TblInput, cn, 1, 2)

		If Not rrcd0.EOF Then
			' MoveLast makes RecordCount reliable before the step is computed. For example, a
			' Maximum of 100 and 8 distinct projects gives a step of 12.5.
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False

			If Not IsNt(rrcd0.Fields("ProgettoXls").Value) Then
				Stringa = Trim(rrcd0.Fields("ProgettoXls").Value)
				' When several projects match the LIKE pattern, the first one returned supplies
				' the id. A text with no matching project leaves its rows at idprogetto 0.
				rrcd1.Open("Select id,TitoloBreve from progetti where titoloBreve like '" & Controlla_Likestringa(Stringa) & "'", cn, 1, 2)
				If rrcd1.EOF = False Then
					EseguiSqlComm("update contabilitaprogettoXls set idprogetto = " & rrcd1.Fields("id").Value & " where ProgettoXls like '" & Controlla_Likestringa(Stringa) & "'")
				End If
				rrcd1.Close()
			End If
			' Wraps the bar to 0 rather than letting the position pass Maximum. Floating-point
			' steps such as 12.5 can add up just past it, and ProgressBar1.Value rejects a value
			' above Maximum.
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		TblOutput = "select "
		TblOutput += " id,datatransazione,idprogetto,DataReport  "
		TblOutput += " from "
		TblOutput += " ContabilitaProgettoXls "
		TblOutput += " order by datatransazione"


		' This pass edits dates row by row through the recordset instead of by UPDATE statements,
		' because each row's fix depends on its own values.
		rrcd10.Open(TblOutput, cn, 1, 2)

		Dim DataTr As Date
		Dim DataRep As Date
		While rrcd10.EOF = False
			' idprogetto is declared NOT NULL with default 0, so rows whose project was not
			' matched also reach the Else branch.
			If IsNt(rrcd10.Fields("idProgetto").Value) Then
			Else

				' A missing report date is filled from the transaction date, and the other way
				' round. Rows with neither date are left alone.
				If IsNt(rrcd10.Fields("DataReport").Value) Then
					rrcd10.Fields("DataReport").Value = rrcd10.Fields("datatransazione").Value
					' Only this edit is followed by an explicit Update. The later edits in the
					' loop are saved by ADO when MoveNext leaves the record.
					rrcd10.Update()
				End If
				If IsNt(rrcd10.Fields("datatransazione").Value) And IsNt(rrcd10.Fields("DataReport").Value) Then
					GoTo prossimo
				End If
				If IsNt(rrcd10.Fields("datatransazione").Value) Then
					rrcd10.Fields("datatransazione").Value = rrcd10.Fields("DataReport").Value
				End If
				If IsNt(rrcd10.Fields("DataReport").Value) Then
					rrcd10.Fields("DataReport").Value = rrcd10.Fields("datatransazione").Value
				End If

				If IsNt(rrcd10.Fields("datatransazione").Value) And IsNt(rrcd10.Fields("DataReport").Value) Then
					GoTo prossimo
				End If

				DataTr = rrcd10.Fields("datatransazione").Value
				DataRep = rrcd10.Fields("DataReport").Value
				' A date pair is first checked with ControllaDate against project 10000001 and
				' then against the row's own project. On a failure, the transaction date is set to
				' the day after LaDataDef or LaDataDefProgetto. DateSerial rolls Day + 1 over the
				' month end, so a defining date on the 31st of a month gives the 1st of the next
				' month.
				If ControllaDate(DataTr, DataRep, 10000001, Id_SedeGlobale) = False Then
					rrcd10.Fields("datatransazione").Value = DateSerial(Year(LaDataDef), Month(LaDataDef), Day(LaDataDef) + 1)
				Else
					If ControllaDate(DataTr, DataRep, CDbl(rrcd10.Fields("idprogetto").Value), Id_SedeGlobale) = False Then
						rrcd10.Fields("datatransazione").Value = DateSerial(Year(LaDataDefProgetto(rrcd10.Fields("idprogetto").Value)), Month(LaDataDefProgetto(rrcd10.Fields("idprogetto").Value)), Day(LaDataDefProgetto(rrcd10.Fields("idprogetto").Value)) + 1)
					Else

					End If
				End If
			End If
prossimo:
			rrcd10.MoveNext()
		End While
		rrcd10.Close()


		sql = "Select "
		sql += vbCrLf + "  BItemXls,idprogetto, description"
		sql += vbCrLf + " From "
		sql += vbCrLf + " ContabilitaProgettoXls"
		sql += vbCrLf + " group By"
		sql += vbCrLf + " BItemXls,idprogetto, description"


		rrcd0.Open(sql, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False
			If Not IsNt(rrcd0.Fields("BItemXls").Value) Then
				' Accounts are matched by prefix, with contoreport LIKE 'item%', among accounts of
				' the row's project or of project 10000001, and the first one returned wins. The
				' UPDATE also matches BItemXls by prefix, within that exact project. So "Fuel" and
				' "Fuel car" both receive the account found for whichever of the two is processed
				' later.
				rrcd1.Open("Select * from conti where contoreport like '" & Controlla_Likestringa(Trim(rrcd0.Fields("BItemXls").Value)) & "%' and (IDprogetto=" & rrcd0.Fields("idprogetto").Value & " or idprogetto = 10000001)", cn, 1, 2)
				If rrcd1.EOF = False Then
					EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls like '" & Controlla_Likestringa(Trim(rrcd0.Fields("BItemXls").Value)) & "%' and (IDprogetto=" & rrcd0.Fields("idprogetto").Value & ") ")
				End If
				rrcd1.Close()
			End If
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		sql = "Select "
		sql += vbCrLf + " contocpxls"
		sql += vbCrLf + " From "
		sql += vbCrLf + " ContabilitaProgettoXls"
		sql += vbCrLf + " group By"
		sql += vbCrLf + " contocpxls"


		rrcd0.Open(sql, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If


		While rrcd0.EOF = False
			If Not IsNt(rrcd0.Fields("contocpxls").Value) Then
				' Counter-accounts are looked up only among accounts of project 10000001, again by
				' prefix. The same account then becomes IdContoCp for rows with that
				' counter-account text.
				rrcd1.Open("Select * from conti where contoreport like '" & Controlla_Likestringa(Trim(rrcd0.Fields("contocpxls").Value)) & "%' and IDprogetto=10000001", cn, 1, 2)
				If rrcd1.EOF = False Then
					EseguiSqlComm("update contabilitaprogettoXls set IdContocp = " & rrcd1.Fields("idconto").Value & " where contocpxls like '" & Controlla_Likestringa(Trim(rrcd0.Fields("contocpxls").Value)) & "'")
				End If
				If rrcd1.EOF = False Then
					' For rows of project 10000001 whose budget item text equals this
					' counter-account text, the same account is also set as the main account.
					EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls like '" & Controlla_Likestringa(Trim(rrcd0.Fields("contocpxls").Value)) & "' and idprogetto = 10000001")
				End If
				rrcd1.Close()
			End If
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()


		sql = "Select "
		sql += vbCrLf + " Valutaxls"
		sql += vbCrLf + " From "
		sql += vbCrLf + " ContabilitaProgettoXls"
		sql += vbCrLf + " group By"
		sql += vbCrLf + " Valutaxls"


		rrcd0.Open(sql, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False
			If Not IsNt(rrcd0.Fields("Valutaxls").Value) Then
				' F_Valuta turns the currency text into an id. This first pass matches the text
				' exactly; the later pass adds a trailing %.
				EseguiSqlComm("update contabilitaprogettoXls set IdValuta = " & F_Valuta(rrcd0.Fields("Valutaxls").Value) & " where Valutaxls like '" & Controlla_Likestringa(Trim(rrcd0.Fields("Valutaxls").Value)) & "'")
			End If
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		' Rows whose item or counter-account text is "change" get both ids set to 0. In Spese the
		' test idconto = idcontocp (0 = 0) then skips them, so they stay in staging.
		EseguiSqlComm("update contabilitaprogettoXls set IdConto = 0 where BItemXls like 'change'  ")
		EseguiSqlComm("update contabilitaprogettoXls set IdContocp = 0 where BItemXls like 'change'  ")
		EseguiSqlComm("update contabilitaprogettoXls set IdConto = 0 where contocpxls like 'change'  ")
		EseguiSqlComm("update contabilitaprogettoXls set IdContocp = 0 where contocpxls like 'change'  ")

		' Clears the counter-account on any row whose account or counter-account is the one
		' returned by F_ContoTransfers, and the next pair does the same for F_ContoInvii.
		EseguiSqlComm("update contabilitaprogettoXls set IdContocp = 0 where idconto=  " & F_ContoTransfers)
		EseguiSqlComm("update contabilitaprogettoXls set IdContocp = 0 where idcontocp=  " & F_ContoTransfers)

		EseguiSqlComm("update contabilitaprogettoXls set IdContocp = 0 where idconto=  " & F_ContoInvii)
		EseguiSqlComm("update contabilitaprogettoXls set IdContocp = 0 where idcontocp=  " & F_ContoInvii)


		' Badges are looked up only from rows with no budget item, but the UPDATE sets idcontatto
		' on every row carrying that badge, with or without an item.
		TblInput = "Select "
		TblInput += " badge"
		TblInput += " From "
		TblInput += " ContabilitaProgettoXls where BItemXls is null"
		TblInput += " group By"
		TblInput += " badge"

		rrcd0.Open(TblInput, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False

			If Not IsNt(rrcd0.Fields("Badge").Value) Then
				Stringa = rrcd0.Fields("Badge").Value
				rrcd1.Open("Select * from contatti where badge like '" & Controlla_Likestringa(Stringa) & "'", cn, 1, 2)
				If rrcd1.EOF = False Then
					EseguiSqlComm("update contabilitaprogettoXls set idcontatto = " & rrcd1.Fields("idContatto").Value & " where badge like '" & Controlla_Likestringa(Stringa) & "'")
				End If
				rrcd1.Close()
			End If
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		' For every row with a contact, the account is replaced by the one IdContoRiLeggi derives
		' from the contact's registry type. This overrides any account set from the budget item.
		TblInput = "Select "
		TblInput += " *"
		TblInput += " From "
		TblInput += " ContabilitaProgettoXls"
		TblInput += " where idcontatto > 0"

		rrcd0.Open(TblInput, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False

			rrcd0.Fields("idconto").Value = IdContoRiLeggi(rrcd0.Fields("idContatto").Value)
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)

			' Writes the new account back before moving on. Without it, the edit would only be
			' saved by the implicit save on MoveNext.
			rrcd0.Update()

			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		sql = "Select "
		sql += vbCrLf + " Valutaxls"
		sql += vbCrLf + " From "
		sql += vbCrLf + " ContabilitaProgettoXls"
		sql += vbCrLf + " group By"
		sql += vbCrLf + " Valutaxls"


		rrcd0.Open(sql, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False
			If Not IsNt(rrcd0.Fields("Valutaxls").Value) Then
				Stringa = Trim(rrcd0.Fields("Valutaxls").Value)
				' The second currency pass matches by prefix. A value that is a prefix of another
				' value therefore also overwrites the id of rows holding the longer text,
				' depending on the order the values are processed.
				EseguiSqlComm("update contabilitaprogettoXls set IdValuta = " & F_Valuta(Stringa) & " where Valutaxls like '" & Controlla_Likestringa(Stringa) & "%'")
			End If
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		If Not IsNt(C_Sede) Then
			' The chosen branch fills rows with no administrative branch or with the branch chosen
			' before, so other branches given in the sheet are kept.
			sql = "update contabilitaprogettoXls set Idsedeamm = " & C_Sede & " where idsedeamm =0 or idsedeamm is null or idsedeamm = " & C_SedePrec
			EseguiSqlComm(sql)
			' Remembering the branch lets the next choice replace it. For example, choosing branch
			' 3 fills rows at 0 with 3; choosing 5 later moves every row at 3 to 5, including rows
			' whose sheet already named branch 3. On the first run from Load, C_Sede is still 0,
			' so rows at 0 are simply set to 0.
			C_SedePrec = C_Sede

		End If

		Close_rrcd()

	End Sub

	''' <summary>
	''' A branch choice reruns the whole AggiornaValori, so all ids are reset and resolved again,
	''' then the grid is reloaded and the import button is enabled.
	''' </summary>
	Private Sub DCSede_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.SelectionChangeCommitted

		If DCSede.SelectedValue Is Nothing Then
			Exit Sub

		End If

		C_Sede = DCSede.SelectedValue

		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

		AggiornaValori()

		' Errors raised while reloading the grid or setting its columns are ignored from here to
		' the end of the handler.
		On Error Resume Next
		Ridimensiona()


		Command1.Enabled = True
		Command1.Visible = True
		Command1.TabStop = True
		Command1.Focus()


	End Sub

	''' <summary>
	''' Command1 stays disabled after this click until a branch change enables it again.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		On Error Resume Next

		Me.Cursor = Cursors.WaitCursor
		Command1.Enabled = False
		' Without a branch the import cannot set the competence branch of project 10000001 rows,
		' so focus goes back to the selector.
		If IsNt(C_Sede) Then
			DCSede.Focus()
			Me.Cursor = Cursors.Default
			Exit Sub
		End If

		Spese()

		On Error Resume Next
		Ridimensiona()
		Me.Cursor = Cursors.Default


	End Sub

	''' <summary>
	''' Deletes one staged row by id and reloads the grid to show the table without it.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

		If IsNt(nr_record) Then
			Exit Sub
		End If
		EseguiSqlComm("Delete from ContabilitaProgettoXls where id = " & nr_record)

		On Error Resume Next
		Ridimensiona()

	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

		On Error Resume Next
		Close_rrcd()
		Close()

	End Sub

	''' <summary>
	''' Keeps the grid 29 pixels narrower than the form and stretches Label21 across the top edge.
	''' Errors are ignored, since Resize can fire before the controls exist.
	''' </summary>
	Private Sub ImportaDaFileXlsPd_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

		On Error Resume Next

		DataGrid2.Width = Me.Width - 29
		Label21.Width = Me.Width
		Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)


	End Sub

	''' <summary>
	''' Builds a query that pairs each staged row with the names behind its ids (project title,
	''' account, contact, currency, counter-account and branch city). Left joins keep rows whose ids
	''' are still 0 and show null names for them.
	''' </summary>
	Private Function QuerySql() As String

		Dim lavoro_sql As String = ""
		lavoro_sql = "Select "
		lavoro_sql += " ContabilitaProgettoXls.ID, "
		lavoro_sql += " ContabilitaProgettoXls.Ref_Nr, "
		lavoro_sql += " ContabilitaProgettoXls.DataTransazione,"
		lavoro_sql += " ContabilitaProgettoXls.DataReport, "
		lavoro_sql += " ContabilitaProgettoXls.DataFattura, "
		lavoro_sql += " ContabilitaProgettoXls.ProgettoXls,"
		lavoro_sql += " progetti.TitoloBreve, "
		lavoro_sql += " ContabilitaProgettoXls.BItemXls, "
		lavoro_sql += " conti.NomeConto, "
		lavoro_sql += " ContabilitaProgettoXls.Badge, "
		lavoro_sql += " B.Nomesocietà, "
		lavoro_sql += " ContabilitaProgettoXls.Description, "
		lavoro_sql += " ContabilitaProgettoXls.ValutaXls, "
		lavoro_sql += " valute.Descrizione,"
		lavoro_sql += " ContabilitaProgettoXls.ContoCpXls , "
		lavoro_sql += " conti_1.NomeConto AS ControPartita,"
		lavoro_sql += " ContabilitaProgettoXls.ImportoDepositi, "
		lavoro_sql += " ContabilitaProgettoXls.ImportoPrelievi, "
		lavoro_sql += " ContabilitaProgettoXls.EuroDepositi,"
		lavoro_sql += " ContabilitaProgettoXls.EuroPrelievi, "
		lavoro_sql += " ContabilitaProgettoXls.idprogetto, "
		lavoro_sql += " ContabilitaProgettoXls.idValuta, "
		lavoro_sql += " ContabilitaProgettoXls.IdContoCp , "
		lavoro_sql += " ContabilitaProgettoXls.idconto, "
		lavoro_sql += " ContabilitaProgettoXls.idContatto,"
		lavoro_sql += " ContabilitaProgettoXls.idContatto,"
		lavoro_sql += " ContabilitaProgettoXls.idSedeAmm,"
		lavoro_sql += " elencosedi.città"
		lavoro_sql += " FROM         "
		lavoro_sql += " ContabilitaProgettoXls "
		lavoro_sql += " left JOIN contatti ON "
		lavoro_sql += " ContabilitaProgettoXls.idcontatto = contatti.IdContatto "
		lavoro_sql += " left JOIN contatti B ON "
		lavoro_sql += " ContabilitaProgettoXls.idcontatto = B.IdContatto "
		lavoro_sql += " left JOIN conti "
		lavoro_sql += " ON ContabilitaProgettoXls.idconto = conti.IdConto "
		lavoro_sql += " left JOIN progetti "
		lavoro_sql += " ON ContabilitaProgettoXls.idprogetto = progetti.ID "
		lavoro_sql += " left JOIN valute "
		lavoro_sql += " ON ContabilitaProgettoXls.idValuta = valute.Id "
		lavoro_sql += " left JOIN conti conti_1"
		lavoro_sql += "  ON ContabilitaProgettoXls.IdContoCp = conti_1.IdConto"
		lavoro_sql += " left JOIN elencosedi"
		lavoro_sql += "  ON ContabilitaProgettoXls.Idsedeamm = elencosedi.IdSede"


		Return lavoro_sql
	End Function

	''' <summary>
	''' Takes the first word of the current rrcd0 row's Description and looks for a contact whose
	''' name starts with it. For example, with "ACME Ltd payment", pp is 0 by default, so the search
	''' starts at 1 and finds the space at 5, giving "ACME". Leading spaces are skipped by the inner
	''' While. With no space at all, the whole description is used. Dots become spaces. On a match,
	''' idContatto and idconto are set through the ByRef arguments. Exit For stops after the first
	''' word whether it matched or not.
	''' </summary>
	Private Sub Cerca_nome(ByRef idconto As Object, ByRef idContatto As Integer)
		Dim Partenza As Integer
		Dim Fine As Integer

		Dim ik As Integer
		If IsNt(rrcd0.Fields("Description").Value) Then
			Exit Sub
		End If

		i = 0
		Dim pp As Short

		Partenza = pp
		Fine = Len(rrcd0.Fields("Description").Value) - 2

		For i = Partenza To Fine
			ik = i + 1
			i = InStr(ik, rrcd0.Fields("Description").Value, " ")

			While i = ik
				ik = i + 1
				i = InStr(ik, rrcd0.Fields("Description").Value, " ")

			End While
			If i > 0 Then

				Stringa = Mid(rrcd0.Fields("Description").Value, ik, i - ik)
			Else


				Stringa = Mid(rrcd0.Fields("Description").Value, 1, Len(rrcd0.Fields("Description").Value))
			End If
			Stringa = Replace(Stringa, ".", " ")
			sql = "select idcontatto "
			sql += vbCrLf + " from contatti"
			sql += vbCrLf + " where nomesocietà "
			sql += vbCrLf + " like '" & TestoSql(Stringa) & "%'"
			rrcd20.Open(sql, cn, 1, 2)
			If rrcd20.EOF = False Then
				idContatto = rrcd20.Fields("idContatto").Value
				rrcd20.Close()
				idconto = IdContoRiLeggi(idContatto)
				Exit Sub
			End If
			rrcd20.Close()
			Exit For
		Next
	End Sub


	''' <summary>
	''' Follows contact → idtipoanagrafica → TipoAnagrafica.idconto and returns that account as a
	''' Double boxed in Object. When no contact has the id, the S_WarnCodeMissing message is shown.
	''' </summary>
	Public Function IdContoRiLeggi(ByRef idContatto As Integer) As Object
		Dim d As Double
		TblInput3 = "Select * from Contatti where Idcontatto = " & idContatto
		Dim rs As New ADODB.Recordset
		rs.Open(TblInput3, cn, 1, 2)

		If rs.EOF = True Then
			GoTo L1
		End If
		rs.MoveFirst()
		Dim ii As Integer
		ii = rs.Fields("idtipoanagrafica").Value
		rs.Close()
		TblInput3 = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & ii
		rs.Open(TblInput3, cn, 1, 2)
		rs.MoveFirst()
		d = rs.Fields("idconto").Value
L0:
		rs.Close()

		Return d
L1:
		MsgBox(S_WarnCodeMissing)
		Resume L0
	End Function

	''' <summary>
	''' Translates the labels and fills the branch list, then asks for a workbook; cancelling closes
	''' the form. The staging table is then dropped and rebuilt, so it only ever holds the chosen
	''' file. The file is imported, the ids are resolved and the grid is shown.
	''' </summary>
	Private Sub ImportaDaFileXlsPd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim Da_ExcelCent As Boolean
		TraduciFormImportaDaFileXlsPD()
		On Error Resume Next

		C_idgruppo1 = 0
		C_idgruppo2 = 0
		C_idgruppo3 = 0

		CaricaCB(DCSede, "Select * from elencosedi order by città", "Città", "idsede")

		On Error Resume Next
		DCSede.Text = ""

		On Error Resume Next
		Dim rs As New ADODB.Recordset

		Dim nomefileinput As String = ""
		txtFileOrigine.Text = "Excell"
		If ApriFileExcel(OpenFileDialog1, nomefileinput) Then
			txtFileOrigine.Text = nomefileinput
			txtFileZippato.Text = nomefileinput
		Else
			Close()
			Exit Sub
		End If

		' From here on, an error shows its description and execution resumes at the statement
		' after the one that failed.
		On Error GoTo Errore


		' Dropping and recreating keeps the schema exactly as below. The id columns are NOT NULL
		' with default 0, so rows with no match hold 0, never null. Ridimensiona and Spese depend
		' on this column order and these names.
		sql = "drop  TABLE ContabilitaProgettoXls "
		EseguiSqlComm(sql)

		sql = "CREATE TABLE ContabilitaProgettoXls ("
		sql += vbCrLf + " ID int identity(1,1) NOT NULL,"
		sql += vbCrLf + " DataTransazione datetime NULL,"
		sql += vbCrLf + " DataReport datetime NULL,"
		sql += vbCrLf + " DataFattura smalldatetime NULL,"
		sql += vbCrLf + " ProgettoXls nvarchar(255) NULL,"
		sql += vbCrLf + " BItemXls nvarchar(255) NULL,"
		sql += vbCrLf + " Badge nvarchar(255) NULL,"
		sql += vbCrLf + " Voucher nvarchar(255) NULL,"
		sql += vbCrLf + " Checks nvarchar(255) NULL,"
		sql += vbCrLf + " Ref_Nr nvarchar(255) NULL,"
		sql += vbCrLf + " Description nvarchar(255) NULL,"
		sql += vbCrLf + " ValutaXls nvarchar(255) NULL,"
		sql += vbCrLf + " ContoCpXls nvarchar(255) NULL,"
		sql += vbCrLf + " ImportoPrelievi decimal(18,2) NULL,"
		sql += vbCrLf + " ImportoDepositi decimal(18,2) NULL,"
		sql += vbCrLf + " EuroPrelievi decimal(18,2) NULL,"
		sql += vbCrLf + " EuroDepositi decimal(18,2) NULL,"
		sql += vbCrLf + " idprogetto int not NULL default 0,"
		sql += vbCrLf + " idValuta  int not NULL default 0,"
		sql += vbCrLf + " IdContoCp int not NULL default 0,"
		sql += vbCrLf + " idconto int not NULL default 0,"
		sql += vbCrLf + " idcontatto int not NULL default 0,"
		sql += vbCrLf + " tasso decimal (18,6) not NULL default 1,"
		sql += vbCrLf + " idsedeAmm int not NULL default 0"
		sql += vbCrLf + " )"

		EseguiSqlComm(sql)

		Me.Cursor = Cursors.WaitCursor
		EseguiSqlComm("delete  from ContabilitaProgettoXls")

		' The path comes from txtFileZippato, which holds the same name as txtFileOrigine.
		Importa_ExcelPD((txtFileZippato.Text), 1, Da_ExcelCent)
		MyXl.Application.Visible = False

		On Error Resume Next

		Cursor.Current = Cursors.Default

		' Runs with C_Sede still unset, so every id is resolved but no branch is applied yet.
		AggiornaValori()

		On Error Resume Next
		Ridimensiona()

		Me.Cursor = Cursors.Default

		Command1.Enabled = True
		Command1.Visible = True
		Command1.TabStop = True
		Command1.Focus()
		Exit Sub

Errore:
		MsgBox(Err.Description)
		Resume Next


	End Sub


	''' <summary>
	''' Reloads the staging table through the separate SqlClient connection cs into the DataTable
	''' Campi_xls and binds it to DataGrid2 through a new BindingSource. Because a new BindingSource
	''' replaces the old one, any auto-filter the user set is dropped each time, and Spese, which
	''' calls this first, therefore sees every staged row.
	''' </summary>
	Private Sub Ridimensiona()

		On Error Resume Next


		Apri_Cs()
		Campi_xls = New DataTable
		Command02 = cs.CreateCommand()
		Command02.CommandText = "SELECT *  From ContabilitaProgettoXls order by id"
		StringaExportDataGrid2 = Command02.CommandText
		Campi_xls.Clear()
		Campi_xls.Load(Command02.ExecuteReader)
		Command02.Dispose()
		DataGrid2.InitializeLifetimeService()

		' A BindingSource with no data member binds the DataTable itself.
		Dim sourceData As New BindingSource(Campi_xls, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = sourceData
		If Not DataGrid2.DataSource Is Nothing Then
			For Each column As DataGridViewColumn In DataGrid2.Columns
				' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell built from
				' the original header, which gives every column a filter drop-down.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
		DataGrid2.RowTemplate.Height = 19

		' The DataTable already holds the rows, so cs can be closed while the grid stays bound.
		Cs_close(cs, Command02)

		DataGrid2.ReadOnly = True
		' Widths are set by position, and positions follow the CREATE TABLE order in Load (0 ID, 1
		' DataTransazione, … 17 idprogetto, 18 idValuta … 23 idsedeAmm). Reordering the table's
		' columns moves these widths onto other columns.
		DataGrid2.Columns(0).Width = 70
		DataGrid2.Columns(1).Width = 90
		DataGrid2.Columns(2).Width = 90
		DataGrid2.Columns(3).Width = 90
		DataGrid2.Columns(4).Width = 90
		DataGrid2.Columns(5).Width = 150
		DataGrid2.Columns("idprogetto").HeaderText = "Progetto Npw"
		DataGrid2.Columns(6).Width = 150
		DataGrid2.Columns(7).Width = 150
		DataGrid2.Columns("idconto").HeaderText = "Conto Npw"
		DataGrid2.Columns(8).Width = 150
		DataGrid2.Columns(11).Width = 250
		DataGrid2.Columns(12).Width = 70
		DataGrid2.Columns("idValuta").HeaderText = "Valuta Npw"
		DataGrid2.Columns(13).Width = 70
		DataGrid2.Columns(14).Width = 150
		DataGrid2.Columns("IdContoCp").HeaderText = "Conto C/P Npw"
		DataGrid2.Columns(15).Width = 150
		DataGrid2.Columns(16).Width = 100
		DataGrid2.Columns("ImportoDepositi").HeaderText = "Dare Valuta"
		DataGrid2.Columns(17).Width = 100
		DataGrid2.Columns("ImportoPrelievi").HeaderText = "Avere Valuta"
		DataGrid2.Columns(18).Width = 100
		DataGrid2.Columns("EuroDepositi").HeaderText = "Dare €"
		DataGrid2.Columns(19).Width = 100
		DataGrid2.Columns("EuroPrelievi").HeaderText = "Avere €"

		' With 24 columns this hides positions 18 to 22 (idValuta, IdContoCp, idconto, idcontatto
		' and tasso), leaving idprogetto and the last column, idsedeAmm, visible.
		For i = 18 To DataGrid2.Columns.Count - 2
			DataGrid2.Columns(i).Visible = False
		Next


		TraduciFormDataGrid_ImportaDaFileXlsPD()

	End Sub

	''' <summary>
	''' Resolves projects and accounts through the link tables collegamentoprogettiXls and
	''' collegamentocontiXls, using exact matches instead of the prefix matches of AggiornaValori.
	''' </summary>
	Private Sub AggiornaTabella()

		TblInput = "Select "
		TblInput += " ProgettoXls"
		TblInput += " From "
		TblInput += " ContabilitaProgettoXls"
		TblInput += " group By"
		TblInput += " ProgettoXls"


		rrcd0.Open(TblInput, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)

			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If
		Dim ContoTrasf As Integer
		Dim ContattoTerzi As Integer
		While rrcd0.EOF = False
			If Not IsNt(rrcd0.Fields("ProgettoXls").Value) Then
				With rrcd1
					.Open("Select id,TitoloBreve from collegamentoprogettiXls where titoloBreveXls='" & TestoSql(rrcd0.Fields("ProgettoXls").Value) & "'", cn, 1, 2)
					If rrcd1.EOF = False Then
						' Besides the staging rows, the link table collegamentocontiXls also
						' receives the project id for every entry with that title.
						EseguiSqlComm("update collegamentocontiXls set idprogetto = " & rrcd1.Fields("id").Value & " where titolobreve='" & TestoSql(rrcd1.Fields("titolobreve").Value) & "'")
					End If
					If rrcd1.EOF = False Then
						EseguiSqlComm("update contabilitaprogettoXls set idprogetto = " & rrcd1.Fields("id").Value & " where ProgettoXls='" & TestoSql(rrcd0.Fields("ProgettoXls").Value) & "'")
					End If
					.Close()
				End With
			End If
			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)
			rrcd0.MoveNext()
		End While

		rrcd0.Close()

		TblInput = "Select "
		TblInput += " BItemXls,idprogetto, description"
		TblInput += " From "
		TblInput += " ContabilitaProgettoXls"
		TblInput += " group By"
		TblInput += " BItemXls,idprogetto, description"

		rrcd0.Open(TblInput, cn, 1, 2)

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passi = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
			rrcd0.MoveFirst()
			Absolute_Position = 0
		End If

		While rrcd0.EOF = False
			If Not IsNt(rrcd0.Fields("idprogetto").Value) And Not IsNt(rrcd0.Fields("BItemXls").Value) Then
				With rrcd1
					' A match on BItemsXls overwrites the account unconditionally. The lookups by
					' contoreport below only fill rows still at 0 or null, so a BItemsXls match
					' takes precedence.
					.Open("Select * from collegamentocontiXls where BItemsXls like '" & TestoSql(Trim(rrcd0.Fields("BItemXls").Value)) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value, cn, 1, 2)
					If rrcd1.EOF = False Then
						EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls ='" & TestoSql(rrcd0.Fields("BItemXls").Value) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value)
					End If
					.Close()
				End With
				With rrcd1
					.Open("Select * from collegamentocontiXls where contoreport ='" & TestoSql(Trim(rrcd0.Fields("BItemXls").Value)) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value, cn, 1, 2)
					If rrcd1.EOF = False Then
						EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls ='" & TestoSql(rrcd0.Fields("BItemXls").Value) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value & " and idconto=0")
					End If
					If rrcd1.EOF = False Then
						EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls ='" & TestoSql(rrcd0.Fields("BItemXls").Value) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value & " and idconto is null")
					End If
					.Close()
				End With
				With rrcd1
					.Open("Select * from collegamentocontiXls where contoreport ='" & TestoSql(Trim(rrcd0.Fields("BItemXls").Value)) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value, cn, 1, 2)
					If rrcd1.EOF = False Then
						EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls ='" & TestoSql(rrcd0.Fields("BItemXls").Value) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value & " and idconto=0")
					End If
					If rrcd1.EOF = False Then
						EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & rrcd1.Fields("idconto").Value & " where BItemXls ='" & TestoSql(rrcd0.Fields("BItemXls").Value) & "' and IDprogetto=" & rrcd0.Fields("idprogetto").Value & " and idconto is null")
					End If
					.Close()
				End With
			End If

			' Like with no wildcard compares the lower-cased item with "cambi" as a whole, so only
			' that exact word, in any case, selects the row.
			If LCase(rrcd0.Fields("BItemXls").Value) Like "cambi" Then
				If Not IsNt(ContoTrasf) Then
					EseguiSqlComm("update contabilitaprogettoXls set IdConto = " & D_Trasf & " where BItemXls like 'CAMBI'  and Description like '" & TestoSql(rrcd0.Fields("Description").Value) & "'")
				End If
				If Not IsNt(ContattoTerzi) Then
					EseguiSqlComm("update contabilitaprogettoXls set idContatto = " & ContattoTerzi & " where BItemXls like 'ANTICIPI'  and Description like '" & TestoSql(rrcd0.Fields("Description").Value) & "'")
				End If
			End If

			If CDbl(Absolute_Position) + Passi > ProgressBar1.Maximum Then
				Absolute_Position = 0
			End If
			Absolute_Position = CDbl(Absolute_Position) + Passi
			ProgressBar1.Value = CInt(Absolute_Position)

			rrcd0.MoveNext()
		End While

		rrcd0.Close()

	End Sub

	''' <summary>
	''' Doubles single quotes so the value can sit inside a quoted SQL literal; for example, O'Brien
	''' becomes O''Brien. Convert.ToString turns Nothing and DBNull into an empty string.
	''' </summary>
	Private Function TestoSql(ByVal valore As Object) As String
		Return Convert.ToString(valore).Replace("'", "''")
	End Function

	''' <summary>
	''' Posts the staged rows to PartitaDoppia after a confirmation. Each grid row that passes the
	''' checks gets a transaction number and two records: one on the account and one on the
	''' counter-account, with mirrored amounts. The staged row is deleted only when both records are
	''' saved. A failed second record removes the first, so a transaction is never left with one
	''' side.
	''' </summary>
	Private Sub Spese()

		Dim ii As Double
		Dim Anni_Precedenti As Integer
		Dim PN_Recs As Integer
		Dim A_PrimaNota As Integer
		Dim DA_PrimaNota As Integer
		Dim PrimoRecord As Object = Nothing
		Anni_Precedenti = 0

		If MsgBox(S_AskImport, vbYesNo + vbQuestion) = vbNo Then
			Exit Sub
		End If

		' Errors from here on are suppressed; failed saves are detected through Err.Number after
		' each Update.
		On Error Resume Next
		Ridimensiona()

		DataGrid2.Rows(0).Selected = True
		Dim Campi As Integer
		Campi = DataGrid2.Rows.Count
		DataGrid2.Rows(0).Selected = True
		ProgressBar1.Visible = True
		Passo_attuale = 0
		' The step is Maximum divided by the row count. For example, a Maximum of 100 and 4 rows
		' gives 25 per row. With one row, the bar starts at half and L12 jumps it to Maximum.
		Passi = Campi
		If Passi = 1 Then
			ProgressBar1.Value = ProgressBar1.Maximum / 2
		Else
			ProgressBar1.Value = ProgressBar1.Maximum / Passi
			Passi = ProgressBar1.Maximum / Passi
		End If

		DataGrid2.Rows(0).Selected = True
		PN_Recs = 0

		' The whole table is opened only so that AddNew can append to it.
		Dim sqlPrimaNota As String = "Select * from PartitaDoppia"

		rrcd11.Open(sqlPrimaNota, cn, 1, 2)


		C_rig = 0
		While C_rig < DataGrid2.Rows.Count

			DataGrid2.Rows(C_rig).Selected = True
			DataGrid2.CurrentCell = DataGrid2.Rows(C_rig).Cells(0)

			' Rows are skipped when the transaction date is not a date, when an id is missing, or
			' when account and counter-account are equal, so a row with both still at 0 is never
			' posted. Skipped rows stay in staging and the grid.
			If Not IsDate(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("dataTransazione").Value) Then
				GoTo L12
			End If


			If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value) Then
				GoTo L12
			End If

			If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idcontocp").Value) Then
				GoTo L12
			End If

			If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogetto").Value) Then
				GoTo L12
			End If

			If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value) Then
				GoTo L12
			End If

			If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idcontocp").Value Then
				GoTo L12
			End If


			PN_Recs = PN_Recs + 1

			' ii becomes the numerotransazione shared by both records of this row.
			AggiornaProgressivoPrimaNotaserie(ii)

			' Anni_Precedenti only flags the first posted row, so DA_PrimaNota keeps the first
			' transaction number while A_PrimaNota follows the last.
			If Anni_Precedenti = 0 Then
				DA_PrimaNota = ii
				Anni_Precedenti = 1
			End If

			On Error Resume Next
			A_PrimaNota = ii
			rrcd11.AddNew()


			On Error Resume Next
			rrcd11.Fields("idsede").Value = Id_SedeGlobale
			rrcd11.Fields("numerotransazione").Value = ii
			' Reference text, for example "Nr. Temp.12 V. 7 Chk 3" for reference 12, voucher 7 and
			' check 3.
			rrcd11.Fields("Ref_Nr").Value = "Nr. Temp." & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Ref_Nr").Value
			If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Voucher").Value) Then
				rrcd11.Fields("Ref_Nr").Value = rrcd11.Fields("Ref_Nr").Value & " V. " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Voucher").Value
			End If
			If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Checks").Value) Then
				rrcd11.Fields("Ref_Nr").Value = rrcd11.Fields("Ref_Nr").Value & " Chk " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Checks").Value
			End If
			rrcd11.Fields("dataTransazione").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("dataTransazione").Value
			rrcd11.Fields("DataReport").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataReport").Value
			rrcd11.Fields("DataFattura").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataFattura").Value
			rrcd11.Fields("idconto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
			' The linked group and project come from the account. The staged project goes into
			' idprogettorendiconto and sets the competence branch through Sede_progetto.
			rrcd11.Fields("IdGruppo").Value = Conto_Collegato(rrcd11.Fields("idconto").Value)

			rrcd11.Fields("idprogetto").Value = Progetto_Collegato(rrcd11.Fields("idconto").Value)
			rrcd11.Fields("idprogettorendiconto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogetto").Value
			rrcd11.Fields("idsedecompetenza").Value = Sede_progetto(rrcd11.Fields("idprogettorendiconto").Value)

			' Project 10000001 takes its competence branch from the branch chosen on the form
			' instead.
			If rrcd11.Fields("idprogettorendiconto").Value = 10000001 Then
				rrcd11.Fields("idsedecompetenza").Value = C_Sede
			End If

			If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value) Then
				rrcd11.Fields("idsedeamm").Value = rrcd11.Fields("idsedecompetenza").Value
			Else
				rrcd11.Fields("idsedeamm").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value
			End If


			rrcd11.Fields("idContatto").Value = 0
			If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idContatto").Value) Then
				rrcd11.Fields("idContatto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idContatto").Value
			End If
			rrcd11.Fields("Description").Value = Trim(Mid(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value, 1, 60))
			rrcd11.Fields("IdValuta").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value
			rrcd11.Fields("importodepositi").Value = 0
			rrcd11.Fields("importoprelievi").Value = 0
			rrcd11.Fields("eurodepositi").Value = 0
			rrcd11.Fields("europrelievi").Value = 0
			' The account side reverses the sheet's columns: sheet withdrawals become its deposits
			' and sheet deposits its withdrawals. For currency 1001 the sheet amounts go to the
			' euro columns and are copied back into the currency columns further down. For
			' example, a sheet withdrawal of 50 gives this record eurodepositi 50, and later
			' importodepositi 50.
			If rrcd11.Fields("IdValuta").Value = 1001 Then
				rrcd11.Fields("importodepositi").Value = 0
				rrcd11.Fields("importoprelievi").Value = 0
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value) Then
					rrcd11.Fields("eurodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value
				End If
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value) Then
					rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value
				End If
			Else
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value) Then
					rrcd11.Fields("importodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value
				End If

				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value) Then
					rrcd11.Fields("importoprelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value
				End If

				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value) Then
					rrcd11.Fields("eurodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value
				End If

				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value) Then
					rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value
				End If

			End If
			' A negative amount moves to the opposite column as a positive one. For example,
			' europrelievi -30 becomes eurodepositi 30 and europrelievi 0.
			If rrcd11.Fields("europrelievi").Value < 0 Then
				rrcd11.Fields("eurodepositi").Value = rrcd11.Fields("europrelievi").Value * -1
				rrcd11.Fields("europrelievi").Value = 0
			End If
			If rrcd11.Fields("eurodepositi").Value < 0 Then
				rrcd11.Fields("europrelievi").Value = rrcd11.Fields("eurodepositi").Value * -1
				rrcd11.Fields("eurodepositi").Value = 0
			End If
			If rrcd11.Fields("importoprelievi").Value < 0 Then
				rrcd11.Fields("importodepositi").Value = rrcd11.Fields("importoprelievi").Value * -1
				rrcd11.Fields("importoprelievi").Value = 0
			End If
			If rrcd11.Fields("importodepositi").Value < 0 Then
				rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("importodepositi").Value * -1
				rrcd11.Fields("importodepositi").Value = 0
			End If

			rrcd11.Fields("definito").Value = 0
			rrcd11.Fields("Spunta").Value = 0
			rrcd11.Fields("Correzione").Value = 0

			' Falls back to "A" when IsNt holds for the description.
			If IsNt(rrcd11.Fields("Description").Value) Then
				rrcd11.Fields("Description").Value = "A"
			End If
			' The badge is copied only for accounts for which F_UsaBadge holds.
			If F_UsaBadge(rrcd11.Fields("idconto").Value) And Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Badge").Value) Then
				rrcd11.Fields("Badge").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Badge").Value
			End If
			On Error Resume Next
			rrcd11.Fields("DValuta").Value = 0
			rrcd11.Fields("AValuta").Value = 0
			If rrcd11.Fields("IdValuta").Value = 1001 Then
				rrcd11.Fields("importodepositi").Value = rrcd11.Fields("eurodepositi").Value
				rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("europrelievi").Value
			End If
			rrcd11.Fields("DValuta").Value = rrcd11.Fields("importodepositi").Value * 0
			rrcd11.Fields("AValuta").Value = rrcd11.Fields("importoprelievi").Value * 0

			Err.Clear()
			' On a failed save the pending record is cancelled and the row is skipped, leaving it
			' in staging for the export on close.
			rrcd11.Update()
			If Err.Number <> 0 Then
				rrcd11.CancelUpdate()
				GoTo L12
			End If
			' Kept so the first record can be found and deleted if the second one fails.
			PrimoRecord = rrcd11.AbsolutePosition


			' The counter side keeps the sheet's orientation, so with the earlier example the
			' sheet withdrawal of 50 lands in its withdrawal column and the pair balances. Only
			' the first record carries the contact.
			rrcd11.AddNew()

			rrcd11.Fields("idsede").Value = Id_SedeGlobale
			rrcd11.Fields("numerotransazione").Value = ii
			rrcd11.Fields("Ref_Nr").Value = "Nr. Temp." & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Ref_Nr").Value
			If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Voucher").Value) Then
				rrcd11.Fields("Ref_Nr").Value = rrcd11.Fields("Ref_Nr").Value & " V. " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Voucher").Value
			End If
			If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Checks").Value) Then
				rrcd11.Fields("Ref_Nr").Value = rrcd11.Fields("Ref_Nr").Value & " Chk " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Checks").Value
			End If

			rrcd11.Fields("dataTransazione").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("dataTransazione").Value
			rrcd11.Fields("DataReport").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataReport").Value
			rrcd11.Fields("DataFattura").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataFattura").Value
			' The counter-account becomes this record's account, and its group and project are
			' derived from it the same way as for the first record.
			rrcd11.Fields("idconto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idcontocp").Value
			rrcd11.Fields("IdGruppo").Value = Conto_Collegato(rrcd11.Fields("idconto").Value)
			rrcd11.Fields("idprogetto").Value = Progetto_Collegato(rrcd11.Fields("idconto").Value)
			rrcd11.Fields("idprogettorendiconto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogetto").Value
			rrcd11.Fields("idsedecompetenza").Value = Sede_progetto(rrcd11.Fields("idprogettorendiconto").Value)

			If rrcd11.Fields("idprogettorendiconto").Value = 10000001 Then
				rrcd11.Fields("idsedecompetenza").Value = C_Sede
			End If

			If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value) Then
				rrcd11.Fields("idsedeamm").Value = rrcd11.Fields("idsedecompetenza").Value
			Else
				rrcd11.Fields("idsedeamm").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value
			End If

			rrcd11.Fields("idContatto").Value = 0
			rrcd11.Fields("Description").Value = Trim(Mid(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value, 1, 60))
			rrcd11.Fields("IdValuta").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value
			rrcd11.Fields("importodepositi").Value = 0
			rrcd11.Fields("importoprelievi").Value = 0
			rrcd11.Fields("eurodepositi").Value = 0
			rrcd11.Fields("europrelievi").Value = 0
			If rrcd11.Fields("IdValuta").Value = 1001 Then
				rrcd11.Fields("importodepositi").Value = 0
				rrcd11.Fields("importoprelievi").Value = 0
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value) Then
					rrcd11.Fields("eurodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value
				End If
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value) Then
					rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value
				End If
			Else
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value) Then
					rrcd11.Fields("importodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value
				End If
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value) Then
					rrcd11.Fields("importoprelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value
				End If
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value) Then
					rrcd11.Fields("eurodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value
				End If
				If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value) Then
					rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value
				End If

			End If
			If rrcd11.Fields("europrelievi").Value < 0 Then
				rrcd11.Fields("eurodepositi").Value = rrcd11.Fields("europrelievi").Value * -1
				rrcd11.Fields("europrelievi").Value = 0
			End If
			If rrcd11.Fields("eurodepositi").Value < 0 Then
				rrcd11.Fields("europrelievi").Value = rrcd11.Fields("eurodepositi").Value * -1
				rrcd11.Fields("eurodepositi").Value = 0
			End If

			If rrcd11.Fields("importoprelievi").Value < 0 Then
				rrcd11.Fields("importodepositi").Value = rrcd11.Fields("importoprelievi").Value * -1
				rrcd11.Fields("importoprelievi").Value = 0
			End If
			If rrcd11.Fields("importodepositi").Value < 0 Then
				rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("importodepositi").Value * -1
				rrcd11.Fields("importodepositi").Value = 0
			End If

			rrcd11.Fields("definito").Value = 0
			rrcd11.Fields("Spunta").Value = 0
			rrcd11.Fields("Correzione").Value = 0

			On Error Resume Next
			rrcd11.Fields("DValuta").Value = 0
			rrcd11.Fields("AValuta").Value = 0
			If rrcd11.Fields("IdValuta").Value = 1001 Then
				rrcd11.Fields("importodepositi").Value = rrcd11.Fields("eurodepositi").Value
				rrcd11.Fields("importoprelievi").Value = rrcd11.Fields("europrelievi").Value
			End If
			rrcd11.Fields("DValuta").Value = rrcd11.Fields("importodepositi").Value * 0
			rrcd11.Fields("AValuta").Value = rrcd11.Fields("importoprelievi").Value * 0

			If F_UsaBadge(rrcd11.Fields("idconto").Value) And Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Badge").Value) Then
				rrcd11.Fields("Badge").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Badge").Value
			End If
			If IsNt(rrcd11.Fields("Description").Value) Then
				rrcd11.Fields("Description").Value = "A"
			End If
			Err.Clear()
			rrcd11.Update()
			' Returns to the first record and deletes it, so a failed pair leaves neither record
			' behind.
			If Err.Number <> 0 Then
				rrcd11.CancelUpdate()
				rrcd11.AbsolutePosition = PrimoRecord
				rrcd11.Delete()
				GoTo L12
			End If

			' The staged row disappears only after both records are saved, so the grid reloaded
			' after the loop holds only unposted rows.
			EseguiSqlComm("delete from contabilitaprogettoXls where id = " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value)


L12:
			' Passo_attuale is capped at Maximum so the bar's value stays in range.
			If Passi <> 1 Then
				Passo_attuale = CDbl(Passo_attuale) + Passi
				If Passo_attuale > ProgressBar1.Maximum Then
					Passo_attuale = ProgressBar1.Maximum
				End If
				ProgressBar1.Value = CDbl(Passo_attuale)
			Else
				ProgressBar1.Value = ProgressBar1.Maximum
			End If
			DataGrid2.Rows(C_rig).Selected = True
			C_rig = C_rig + 1

		End While


		On Error Resume Next
		Ridimensiona()

		' Reports the first and last transaction numbers written; with no row posted both are 0.
		MsgBox(S_InfoRegTra & DA_PrimaNota & S_InfoAnd & A_PrimaNota)
		Close_rrcd()
		Exit Sub

	End Sub

	''' <summary>
	''' Opens the workbook named in txtFileZippato, adds a worksheet, renames Foglio1 to
	''' ErroriImportazione and sets every cell to Times New Roman size 8. Errors after GetExcel jump
	''' to the end of the method.
	''' </summary>
	Public Sub Apri_Excel()

		If IsNt(txtFileZippato.Text) Then
			Exit Sub
		End If

		GetExcel(txtFileZippato.Text)

		On Error GoTo Errore

		AddWorksheet()
		FocusSheet("Foglio1")
		ChangeName("ErroriImportazione")

		MyXl.Application.Cells.Select()
		xlSheet.Range("A1").Activate()
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With
		With MyXl.Application.Selection.Font
			.NAME = "Times New Roman"
			.Size = 8
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone

		End With

Errore:

	End Sub


	''' <summary>
	''' Exports the grid, which by now holds the rows not posted, before the delete runs on
	''' connection cnn and the recordsets are closed.
	''' </summary>
	Private Sub ImportaDaFileXlsPd_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		EsportaInExcel()
		cnn.Execute("delete * from contabilitàprogettoxls")
		Close_rrcd()

	End Sub
	''' <summary>
	''' Copies the whole grid through the clipboard into the ExpForm sheet of ExpForm.xlsx in the
	''' temp folder, pastes it at A1, fits the columns and rows, deletes column A and saves through
	''' SalvaXls under the name ErroriImportazione.
	''' </summary>
	Private Sub EsportaInExcel()
		If DataGrid2 Is Nothing Then
			Exit Sub
		End If
		GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
		MyXl.Application.Visible = True
		FocusSheet("ExpForm")

		DataGrid2.SelectAll()
		' GetClipboardContent copies what is selected, so SelectAll has to run first.
		Clipboard.SetDataObject(DataGrid2.GetClipboardContent())

		xlSheet.Range("A1").Activate()
		xlSheet.Paste()

		xlSheet.Cells.Select()
		xlSheet.Cells.RowHeight = 14.4
		xlSheet.Cells.EntireColumn.AutoFit()
		xlSheet.Cells.EntireRow.AutoFit()

		xlSheet.Columns("A:A").Select()
		MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

		SalvaXls("ErroriImportazione")

	End Sub


	Private Sub ImportaDaFileXlsPd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

		On Error Resume Next
		Back_Form()
	End Sub


	''' <summary>
	''' Writes one Transfershq record from the current grid row, for currencies other than 1001.
	''' Euro gross and net are eurodepositi - europrelievi, and the local amount is importodepositi
	''' - importoprelievi. The bank account is whichever of counter-account and account is not
	''' D_Trasf. numerotransazione comes from rrcd11's current record, so rrcd11 must be open and
	''' positioned on the matching PartitaDoppia record.
	''' </summary>
	Private Sub Inserisci_transf()

		If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value) Then
			Exit Sub
		End If
		If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value = 1001 Then
			Exit Sub
		End If

		rrcd1.Open("Transfershq", cn, 1, 2)

		With rrcd1

			.AddNew()

			.fields("received").Value = 0
			.fields("iddate").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("DataReport").Value
			.fields("grossTransferred").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value - DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value
			.fields("Transfercharges").Value = 0
			.fields("NetTransferred").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("eurodepositi").Value - DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("europrelievi").Value
			.fields("grossbirr").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value - DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value
			.fields("bankcharges").Value = 0
			.fields("received").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importodepositi").Value - DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("importoprelievi").Value

			If Not DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idcontocp").Value = D_Trasf Then
				.fields("IDContoBanca").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idcontocp").Value
			ElseIf DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idcontocp").Value = D_Trasf Then
				.fields("IDContoBanca").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
			End If
			.fields("IDContoSpese").Value = 0

			If Not IsNt(.fields("NetTransferred").Value) Then
				' The rate is local amount per euro, rounded to 6 places; for example, 5500 over
				' 100 gives 55.
				.fields("ExchangeRate").Value = System.Math.Round(.fields("grossbirr").Value / .fields("NetTransferred").Value, 6)
			End If
			.fields("numerotransazione").Value = rrcd11.Fields("numerotransazione").Value
			.fields("idprogetto").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogetto").Value
			.fields("ValutaCaricata").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value
			.fields("idsedeamm").Value = C_SedeCompetenza
			.fields("idsede").Value = C_SedeCompetenza
			.fields("Idsede1").Value = Id_SedeGlobale

			.fields("idgruppo1").Value = 0
			.fields("idgruppo2").Value = Conto_Collegato(.fields("IDContoBanca").Value)
			.fields("idgruppo3").Value = Conto_Collegato(D_Trasf)

			.fields("idsedelocale").Value = 1
			.fields("ExchangeRateAltraValuta").Value = 1
			.fields("AmountInCurrency").Value = 0
			.fields("TransferChargesAV").Value = 0

			.Update()
			.Close()
		End With

		' New records get id = Idsede1 * 10000000 + idautonumber; for example, Idsede1 3 and
		' idautonumber 42 give 30000042.
		TblInput = "update  Transfershq set id = Idsede1 * 10000000 + idautonumber where (id is null) or (id =0)"

		EseguiSqlComm(TblInput)


	End Sub

	Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

		On Error Resume Next

		If DataGrid2 Is Nothing Then
			Exit Sub
		End If

		' F12 puts every row, and the template for new rows, back to a height of 19.
		If eventArgs.KeyCode = Keys.F12 Then

			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next

		End If


	End Sub

	''' <summary>
	''' Sets button and label texts for Id_LinguaClient EN, ES, PO or FR; any other value gets the
	''' default texts.
	''' </summary>
	Private Sub TraduciFormImportaDaFileXlsPD()
		On Error Resume Next

		Select Case Id_LinguaClient
			Case "EN"
				Command1.Text = "Import Book Keeping"
				Command2.Text = "Delete Row"
				Label1.Text = "C/Account"
				Label21.Text = "Import records from Excel file"
				Label22.Text = "Field"
				Label3.Text = "XLS files"
			Case "ES"
				Command1.Text = "Importación Primera Nota"
				Command2.Text = "Eliminar fila"
				Label1.Text = "C/Cuenta"
				Label21.Text = "Importación Registros de Excel"
				Label22.Text = "Rama Adm."
				Label3.Text = "Archivos XLS"
			Case "PO"
				Command1.Text = "Import primeira nota"
				Command2.Text = "Limpar Line"
				Label1.Text = "C/Quenta"
				Label21.Text = "Importação Contas de Excel"
				Label22.Text = "Filial debitado"
				Label3.Text = "Arquivos XLS"
			Case "FR"
				Command1.Text = "Importer Première Note"
				Command2.Text = "Effacer Line"
				Label1.Text = "C/Conte"
				Label21.Text = "Import Les comptes à partir d'Excel"
				Label22.Text = "Branche Adm"
				Label3.Text = "Fichiers XLS"
			Case Else
				Command1.Text = "Importa Prima Nota"
				Command2.Text = "Cancella Riga"
				Label1.Text = "C/Partita"
				Label21.Text = "Importa contabilità da file Excel"
				Label22.Text = "Sede Amministrativa"
				Label3.Text = "File XLS"
		End Select

	End Sub

End Class
