' Shows supplier instalments that are still unpaid up to a chosen date and lets the user pick a
' paying bank account and filters by supplier type and country. Once confirmed, it copies the
' matching instalments into the per-workstation table FornitoriPreparaPagamenti plus NomePc and
' passes the date and amount on to PagamentiEmissione1. The flags P_Sepa, P_euro, P_Estero and
' P_Ita, the bank id Id_banca and the currency C_val are shared between the check-box handlers,
' the grid reload in Ridimensiona, the total in CalcolaTotale and the batch builder CaricaImporti.
' Ridimensiona always ends by calling CalcolaTotale. Any reload therefore resets the amount field
' to the overdue total. The Bloccata column marks instalments already taken into a batch or
' already issued, and every query here skips those rows.
Imports System.ComponentModel
Imports System.Data.SqlClient

Friend Class PagamentiEmissione
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Ridimensiona replaces this command on every reload, runs the supplier summary query with it
	''' and then disposes it.
	''' </summary>
	Dim Command01 As SqlCommand = New SqlCommand
	''' <summary>
	''' Row index of the DataGrid1 selection and first visible row, saved on double-click and put
	''' back after each reload so the list keeps its scroll position.
	''' </summary>
	Dim PosDgv1, PosStart1 As Integer

	''' <summary>
	''' Holds the full SQL text of the last DataGrid1 query, copied from Command01 just before it
	''' runs.
	''' </summary>
	Dim StringaExportDataGrid1 As String

	Dim Command02 As SqlCommand = New SqlCommand
	''' <summary>
	''' Same pair for DataGrid2, saved when the user clicks that grid and put back at the end of
	''' Ridimensiona.
	''' </summary>
	Dim PosDgv2, PosStart2 As Integer

	Dim StringaExportDataGrid2 As String

	''' <summary>
	''' Scratch copy of the typed amount, handed to ControllaVirgola before FormatNumber rounds it
	''' to two decimals.
	''' </summary>
	Dim ImportoConVirgola As String

	Dim C_Stato As Double
	''' <summary>
	''' Filled by Formatta_data with its verdict on the typed date. False keeps focus on the date
	''' box.
	''' </summary>
	Dim Valida As Boolean
	Dim C_Cassa As Double
	Dim C_Banca As Double
	''' <summary>
	''' Currency id of the chosen bank, read from Banchesedi.IdValuta. It stays 0 when no bank is
	''' chosen or the value is NULL. Only the value 1001 sets P_euro. Any other positive value
	''' forces CheckEstero on.
	''' </summary>
	Dim C_val As Double
	Dim C_Banca1 As Double
	''' <summary>
	''' Supplier id taken from the idfornitore cell on a DataGrid1 double-click. Command9 uses it to
	''' delete and rebuild that supplier's schedule.
	''' </summary>
	Dim C_fornitore As Double

	Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Selecting the whole text on entry means the first keystroke replaces the account name
	''' instead of appending to it.
	''' </summary>
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter

		DataCombo1.Select(0, Len(DataCombo1.Text))
	End Sub

	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		' Enter (13) or Tab (9) confirms the account. Marking the key handled stops the character
		' from reaching the combo.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True

			' Nothing happens until IsNt no longer holds for Id_banca. From then on every country
			' and currency choice is reset before the bank's currency decides it again.
			If IsNt(Id_banca) = False Then

				C_val = 0
				CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
				CheckEuro.CheckState = System.Windows.Forms.CheckState.Unchecked
				CheckSoloITA.CheckState = System.Windows.Forms.CheckState.Unchecked
				P_Sepa = False
				P_euro = False
				P_Ita = False
				With rrcd0
					' Reads the currency of the chosen bank account. Id_banca is concatenated as a
					' number, so the statement has no quotes around it.
					.Open("SELECT IdValuta from Banchesedi where idconto = " & Id_banca, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
					If IsDBNull(.Fields("IdValuta").Value) = False Then C_val = .Fields("IdValuta").Value


					' Example: a bank whose IdValuta is 1001 leaves P_euro True. A bank with
					' IdValuta 1002 clears P_euro and P_Sepa, sets P_Estero and ticks CheckEstero.
					' Ticking CheckEstero raises its CheckedChanged handler, which reloads the
					' grids.
					If C_val = 1001 Then
						P_euro = True
					Else
						P_euro = False
						P_Sepa = False
						P_Estero = True
						CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
						CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
					End If
					.Close()
				End With

				' The Valuta label shows the currency description. The same 1001 test then runs
				' again on the value just read.
				Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_val)
				If C_val = 1001 Then
					P_euro = True
				Else
					P_euro = False
					P_Sepa = False
					P_Estero = True
					CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
					CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
				End If


				' Recomputes the overdue total with the new flags, then moves on to the date box
				' so the user can continue by keyboard.
				CalcolaTotale()
				Data.Focus()
			End If
		End If
	End Sub


	''' <summary>
	''' SelectionChangeCommitted fires only when the user commits a pick from the list. A Nothing
	''' value leaves the bank and the flags as they were.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted

		If DataCombo1.SelectedValue Is Nothing Then

		Else
			' The bank id comes from the bound value column (idConto). The text is then set to the
			' displayed item so it matches the selection.
			Id_banca = CDbl(DataCombo1.SelectedValue)
			DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
			C_val = 0
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckEuro.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckSoloITA.CheckState = System.Windows.Forms.CheckState.Unchecked
			P_Sepa = False
			P_euro = False
			P_Ita = False
			With rrcd0
				.Open("SELECT IdValuta from Banchesedi where idconto = " & Id_banca, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If IsDBNull(.Fields("IdValuta").Value) = False Then C_val = .Fields("IdValuta").Value

				If C_val = 1001 Then
					P_euro = True
				Else
					P_euro = False
					P_Sepa = False
					P_Estero = True
					CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
					CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
				End If
				.Close()
			End With
			Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_val)
			' Unlike the Enter/Tab path, this also unticks CheckSoloITA. Setting CheckState in
			' code raises no Click, so CheckSoloITA_Click does not run, and P_Ita was already
			' cleared just above.
			CheckSoloITA.CheckState = System.Windows.Forms.CheckState.Unchecked
			If C_val = 1001 Then
				P_euro = True
			Else
				P_euro = False
				P_Sepa = False
				P_Estero = True
				CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
				CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
			End If

			CalcolaTotale()
			Data.Focus()


		End If

	End Sub

	''' <summary>
	''' F8 without Shift refills the account list, keeping only accounts whose name or report code
	''' contains the typed text.
	''' </summary>
	Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			' With Id_StatoGlobale above 1, the query takes accounts in group 'C.IV.1.2' or any
			' account whose BancheSedi row has Idsede above 1. Otherwise it takes group 'C.IV.1.1'
			' only. Both branches drop report codes ending in '.0' and groups with BExcl = 1.
			If Id_StatoGlobale > 1 Then
				sql = "SELECT "
				sql = sql & vbCrLf & " C.idconto, "
				sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
				sql = sql & vbCrLf & " from "
				sql = sql & vbCrLf & " conti C"
				sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
				sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
				sql = sql & vbCrLf & " where "
				sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' and not C.contoreport like '%.0'"
				sql = sql & vbCrLf & " Or BS.Idsede > 1 )"
				sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
				If P_Sepa Then
					sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
				End If
				' The typed text is matched anywhere in the name or report code. Single quotes are
				' doubled so the text stays inside the SQL literal, e.g. ab'c becomes ab''c.
				sql = sql & vbCrLf & " AND (C.Nomeconto like '%" & Replace(DataCombo1.Text, "'", "''") & "%'"
				sql = sql & vbCrLf & " OR C.ContoReport like '%" & Replace(DataCombo1.Text, "'", "''") & "%' )"
				sql = sql & vbCrLf & " order by C.nomeconto"
				CaricaCB(DataCombo1, sql, "NomeConto", "idConto")
			Else
				sql = "SELECT "
				sql = sql & vbCrLf & " C.idconto, "
				sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
				sql = sql & vbCrLf & " from "
				sql = sql & vbCrLf & " conti C"
				sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
				sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
				sql = sql & vbCrLf & " where "
				sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' and not C.contoreport like '%.0')"
				' In the second branch, P_euro or P_Sepa limits the list to banks whose idValuta
				' is 1001. P_Sepa also requires the bank's state to have Sepa = 1.
				If P_euro Or P_Sepa Then sql = sql & vbCrLf & " AND Bs.idValuta = 1001"
				If P_Sepa Then
					sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
				End If
				sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
				sql = sql & vbCrLf & " AND (C.Nomeconto like '%" & Replace(DataCombo1.Text, "'", "''") & "%'"
				sql = sql & vbCrLf & " OR C.ContoReport like '%" & Replace(DataCombo1.Text, "'", "''") & "%' )"
				sql = sql & vbCrLf & " order by C.nomeconto"
				CaricaCB(DataCombo1, sql, "NomeConto", "idConto")
			End If
			' After the reload, the combo text is set back to the name and report code of the
			' current Id_banca. Errors from that lookup are ignored.
			On Error Resume Next
			DataCombo1.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", Id_banca)

		End If

		' F9 without Shift reloads the whole account list with no text filter.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			CaricaConti()
		End If
	End Sub

	''' <summary>
	''' Builds the same account list as F8 but with no text filter. It runs at the end of Load and
	''' on F9. P_Estero is first synced with CheckEstero (CheckState 1 is Checked).
	''' </summary>
	Private Sub CaricaConti()
		On Error Resume Next
		If CheckEstero.CheckState = 1 Then
			P_Estero = True
		Else
			P_Estero = False
		End If
		If Id_StatoGlobale > 1 Then
			sql = "SELECT "
			sql = sql & vbCrLf & " C.idconto, "
			sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
			sql = sql & vbCrLf & " from "
			sql = sql & vbCrLf & " conti C"
			sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
			sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' and not C.contoreport like '%.0'"
			sql = sql & vbCrLf & " Or BS.Idsede > 1 )"
			sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
			If P_Sepa Then
				sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
			End If
			sql = sql & vbCrLf & " order by C.nomeconto"
			CaricaCB(DataCombo1, sql, "NomeConto", "idConto")
		Else
			sql = "SELECT "
			sql = sql & vbCrLf & " C.idconto, "
			sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
			sql = sql & vbCrLf & " from "
			sql = sql & vbCrLf & " conti C"
			sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
			sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' and not C.contoreport like '%.0')"
			If P_euro Or P_Sepa Then sql = sql & vbCrLf & " AND Bs.idValuta = 1001"
			sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
			If P_Sepa Then
				sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
			End If
			sql = sql & vbCrLf & " order by C.nomeconto"
			CaricaCB(DataCombo1, sql, "NomeConto", "idConto")
		End If

		On Error Resume Next
		' Puts the current bank's name and report code back into the combo after the list is
		' replaced.
		DataCombo1.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", Id_banca)


	End Sub

	''' <summary>
	''' Confirms the batch. It checks the inputs, settles the country and currency flags from the
	''' boxes, builds the workstation batch table and opens PagamentiEmissione1 with the same date
	''' and amount.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

		' Any missing bank, date or amount, a negative amount or an unparsable date ends the click
		' without any message.
		If IsNt(Id_banca) Then Exit Sub
		If IsNt(Data.Text) Then Exit Sub
		If IsNt(ImportoEmissione.Text) Then Exit Sub
		If ImportoEmissione.Text < 0 Then Exit Sub
		If Not IsDate(Data.Text) Then Exit Sub

		' Fills an empty Intestatario with nomesocietà so the batch rows, which copy
		' contatti.Intestatario, carry a holder name. Under standard NULL logic a NULL
		' Intestatario makes the test unknown, so that row is left unchanged.
		sql = "UPDATE  contatti Set  Intestatario = nomesocietà where Not  Intestatario > ''"
		cn.Execute(sql)

		' A bank whose currency is not 1001 cannot issue SEPA payments, so the box is cleared
		' before the flags are read from it.
		If C_val <> 1001 Then
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If

		' Check states set in code raise no Click, so the P_ flags may lag behind the boxes. This
		' block reads the boxes again before CaricaImporti relies on the flags.
		If CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked Then
			P_Sepa = True
			P_euro = True
			P_Estero = False
		End If
		' Italy-only implies SEPA and excludes the Solo1/Solo3 types. Unticking CheckEstero here
		' raises its CheckedChanged handler, which reloads the grids at this point.
		If CheckSoloITA.CheckState = System.Windows.Forms.CheckState.Checked Then
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked
			CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked
			P_Ita = True
			Solo1.CheckState = System.Windows.Forms.CheckState.Unchecked
			Solo3.CheckState = System.Windows.Forms.CheckState.Unchecked
			Excl1.CheckState = System.Windows.Forms.CheckState.Checked
			Excl3.CheckState = System.Windows.Forms.CheckState.Checked
		End If

		' CheckEstero takes precedence: when ticked it turns SEPA off again, even if the
		' Italy-only block has just ticked it.
		If CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked Then
			P_Estero = True
			P_Sepa = False
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			P_Estero = False
		End If


		' CaricaImporti must run first because it reads the flags, Data and Id_banca. Ripeti is
		' set so that the Activated handler reloads this form's grids when the user comes back to
		' it. The form is hidden rather than closed so its filters and bank survive.
		CaricaImporti()
		TreatForms.LoadForm("PagamentiEmissione1", True)
		Variabili.Ripeti = True
		PagamentiEmissione1.Data.Text = Data.Text
		PagamentiEmissione1.ImportoEmissione.Text = Me.ImportoEmissione.Text


		Me.Hide()


	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		' Closes Partitario too if it is loaded, then closes this form. Closing this form runs
		' FormClosed and its Back_Form call.
		If TreatForms.IsLd("Partitario") Then Partitario.Close()
		Me.Close()
	End Sub


	Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
		With Data
			.Select(0, Len(.Text))
		End With
	End Sub


	''' <summary>
	''' Enter or Tab validates the date, writes the formatted value back and reloads the lists for
	''' that cutoff.
	''' </summary>
	Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True

			' Val_Data goes through Formatta_data, which sets Valida. When the date is accepted,
			' Val_Data holds the text that is written back to the box.
			Val_Data = Data.Text
			Formatta_data(Val_Data, Valida)
			If Valida = False Then
				' A rejected date is selected in full and keeps the focus so the user can retype
				' it.
				Data.SelectionStart = 0
				Data.SelectionLength = Len(Data.Text)
				Data.Focus()
				Exit Sub
			End If
			Data.Text = Val_Data
			' Ridimensiona ends with CalcolaTotale, so any amount already typed is replaced by the
			' new overdue total before focus moves to the amount box.
			Ridimensiona()
			ImportoEmissione.Focus()
		End If
	End Sub

	''' <summary>
	''' Sums the unpaid remainder (importopagamento minus importopagato) of unblocked instalments
	''' due before the date. It writes the result to both the total label and the amount box.
	''' </summary>
	Private Sub CalcolaTotale()
		' An empty date becomes today. A date that still cannot be parsed ends the method and
		' leaves both boxes unchanged.
		If IsNt(Data.Text) Then
			Data.Text = Today
		End If
		If Not IsDate(Data.Text) Then Exit Sub

		Dim rs As ADODB.Recordset = New ADODB.Recordset
		' Rebuilding the date from year, month and day drops any time part of the parsed text.
		Dim D1 As Date = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(Data.Text)))
		sql = "SELECT "
		sql = sql & vbCrLf & "  sum(importopagamento-importopagato)  As Totale "
		sql = sql & vbCrLf & " From Fornitoripagamenti"
		sql = sql & vbCrLf & " INNER JOIN  contatti C ON  FornitoriPagamenti.IdFornitore = C.IdContatto"
		' The filters are P_Ita, P_Sepa and the supplier-type boxes. CheckEstero plays no part
		' here, unlike the DataGrid2 query.
		sql = sql & vbCrLf & " where bloccata =0"
		If P_Ita Then
			sql = sql & vbCrLf & "AND C.IdStato =1"
		End If
		If P_Sepa Then
			sql = sql & vbCrLf & "AND EXISTS (SELECT IdStato from Stati where Sepa = 1 and IdStato = C.idstato)"
		End If
		' This uses a strict less-than against MinoreStringaData(D1), while the grids use
		' less-than-or-equal against StringaData of the date text.
		sql = sql & vbCrLf & " and Datapagamento < " & ModuliUniversali.MinoreStringaData(D1)

		' PrimoGiro records whether the opening "And (" has been written. The first ticked Solo
		' box opens the group and each later one adds " Or ". Example: Solo2 and Solo6 give And
		' (IdTipoAnagrafica=19 Or IdTipoAnagrafica=5 ).
		Dim PrimoGiro As Boolean = False
		' If any Solo box is ticked, the Excl boxes are ignored entirely. They only apply when
		' every Solo box is clear.
		If Solo1.Checked Or Solo2.Checked Or Solo3.Checked Or Solo4.Checked Or Solo5.Checked Or Solo6.Checked Then
			If Solo1.Checked Then
				sql = sql & vbCrLf & " And (IdTipoAnagrafica=7"
				PrimoGiro = True
			End If
			If Solo2.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=19"
				PrimoGiro = True
			End If
			If Solo3.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=2"
				PrimoGiro = True
			End If
			If Solo4.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=4"
				PrimoGiro = True
			End If
			If Solo5.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				' Solo5 adds three type ids at once inside the same OR group.
				sql = sql & "IdTipoAnagrafica=1 Or IdTipoAnagrafica=3  Or IdTipoAnagrafica=10"
				PrimoGiro = True
			End If
			If Solo6.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=5 "
				PrimoGiro = True
			End If
			If PrimoGiro = False Then
			Else
				If PrimoGiro = True Then
					' This closes the group opened by the first ticked Solo box. PrimoGiro is
					' always True here, because this branch only runs when some Solo box is
					' ticked.
					sql = sql & " ) "
				End If
			End If
		Else
			' Each ticked Excl box adds its own AND NOT condition, so several exclusions combine.
			If Excl1.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=7"
			End If
			If Excl2.Checked Then
				sql = sql & vbCrLf & " And Not IdTipoAnagrafica = 19"
			End If
			If Excl3.Checked Then
				sql = sql & vbCrLf & " AND Not  IdTipoAnagrafica=2"
			End If
			If Excl4.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=4"
			End If
			If Excl5.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=5"
			End If

		End If
		rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


		Dim TotalePortafoglio2 As Decimal = 0
		' SUM without GROUP BY returns one row. When no instalment matches, the sum is NULL. The
		' addition then fails under On Error Resume Next and the total stays 0.
		While Not rs.EOF
			With rs
				On Error Resume Next
				TotalePortafoglio2 += .Fields("Totale").Value
			End With
			rs.MoveNext()
		End While


		rs.Close()

		' Example: remainders 1000 and 500.5 give 1500.5, shown as 1,500.50 or 1.500,50 depending
		' on regional settings. The amount box gets the same figure via CStr and then
		' FormatNumber.
		TotalePortafoglio.Text = FormatNumber(TotalePortafoglio2, 2)
		ImportoEmissione.Text = CStr(TotalePortafoglio2)
		ImportoEmissione.Text = FormatNumber(ImportoEmissione.Text, 2)

	End Sub

	''' <summary>
	''' Stores the scroll and selection position for the next reload, and the supplier id for
	''' Command9. Errors, e.g. with no current row, are ignored.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart1 = Me.DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = Me.DataGrid1.CurrentRow.Index
		C_fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idfornitore").Value
	End Sub
	''' <summary>
	''' Ripeti is True only after Command2 has hidden this form. The first activation afterwards
	''' clears it and reloads the grids once, so rows moved into the batch disappear.
	''' </summary>
	Private Sub PagamentiEmissione_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
		If Variabili.Ripeti = True Then
			Variabili.Ripeti = False
			Ridimensiona()
		End If

	End Sub

	''' <summary>
	''' Startup order matters. Null payments are zeroed, issued rows are blocked, this workstation's
	''' earlier batch is released, and only then are the grids, total and account list loaded.
	''' </summary>
	Private Sub PagamentiEmissione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		TraduciFormPagamentiEmissione()

		' Without this, importopagamento minus importopagato would be NULL for those rows and they
		' would drop out of every sum and filter below.
		EseguiSqlComm("update fornitoripagamenti set importopagato=0 where importopagato is null")

		Data.Text = Today

		' Blocks every instalment whose id appears in FornitoriEmettiPagamenti with Emetti = 1, so
		' those rows stay out of the grids, the totals and any new batch.
		sql = "update fornitoripagamenti set bloccata = 1 where Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti"
		sql = sql & vbCrLf & " where   IdScadenziario = fornitoripagamenti.id  and Emetti =1) "
		cn.Execute(sql)

		' Defaults are Solo5 ticked and CheckEstero clear. Setting CheckEstero raises
		' CheckedChanged, and so a reload, only if its state actually changes.
		P_Estero = False
		Solo5.CheckState = System.Windows.Forms.CheckState.Checked
		CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked
		On Error Resume Next
		' Rows this workstation put into its own batch table earlier are unblocked again, so they
		' show up in the lists once more. A row also flagged Emetti = 1 in the issued table above
		' stays blocked. Errors are ignored because the table may not
		' exist yet for this workstation.
		sql = "update fornitoripagamenti set bloccata = 0 where Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
		sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id) "
		sql = sql & vbCrLf & " and not Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti where IdScadenziario = fornitoripagamenti.id and Emetti =1) "
		cn.Execute(sql)
		Ridimensiona()

		Variabili.Ripeti = False

		On Error Resume Next
		' Selects the last row of DataGrid2. With an empty grid the index is -1, and the error is
		' ignored.
		DataGrid2.Rows(DataGrid2.Rows.Count - 1).Selected = True

		' CalcolaTotale runs again here, although Ridimensiona has just called it, and CaricaConti
		' then fills the bank list.
		CalcolaTotale()
		CaricaConti()
	End Sub
	''' <summary>
	''' Rebuilds both grids from the current date, flags and supplier-type boxes, restores the saved
	''' positions and recomputes the total. Nearly every filter change calls it.
	''' </summary>
	Private Sub Ridimensiona()

		On Error Resume Next

		sql = "SELECT "
		sql = sql & vbCrLf & " P.IdFornitore "
		sql = sql & vbCrLf & ", NomeSocietà"
		sql = sql & vbCrLf & ", sum(P.importopagamento-P.importopagato) As Totale "
		' Check1 is the total paid in FornitoriRatePagamenti for the supplier minus the paid total
		' of the listed instalments. A NULL result shows as 0. Example: 800 in rates and 500 paid
		' on instalments gives 300.
		sql = sql & vbCrLf & ", CASE WHEN (SELECT   SUM(ImportoPagato) AS Expr1"
		sql = sql & vbCrLf & "            FROM  FornitoriRatePagamenti AS FR"
		sql = sql & vbCrLf & "            WHERE  (P.IdFornitore = IdFornitore)) - SUM(ImportoPagato) IS NULL then 0 else "
		sql = sql & vbCrLf & "   (SELECT   SUM(ImportoPagato) AS Expr1"
		sql = sql & vbCrLf & "            FROM  FornitoriRatePagamenti AS FR"
		sql = sql & vbCrLf & "            WHERE  (P.IdFornitore = IdFornitore)) - SUM(ImportoPagato) END AS Check1"

		sql = sql & vbCrLf & " From "
		sql = sql & vbCrLf & " Fornitoripagamenti P"
		sql = sql & vbCrLf & " inner join contatti C on C.idcontatto = P.idfornitore"
		sql = sql & vbCrLf & " where P.bloccata =0"
		If P_Ita Then
			sql = sql & vbCrLf & "AND C.IdStato =1"
		End If
		If P_Sepa Then
			sql = sql & vbCrLf & "AND EXISTS (SELECT IdStato from Stati where Sepa = 1 and IdStato = C.idstato)"
		End If
		' The cutoff applies only when the date box is not empty. Instalments due on the cutoff
		' day itself are included.
		If Not IsNt(Data.Text) Then sql = sql & vbCrLf & "AND ( Datapagamento <=" & ModuliUniversali.StringaData(Data.Text) & ")"

		Dim PrimoGiro As Boolean = False
		If Solo1.Checked Or Solo2.Checked Or Solo3.Checked Or Solo4.Checked Or Solo5.Checked Or Solo6.Checked Then
			If Solo1.Checked Then
				sql = sql & vbCrLf & " And (IdTipoAnagrafica=7"
				PrimoGiro = True
			End If
			If Solo2.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=19"
				PrimoGiro = True
			End If
			If Solo3.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=2"
				PrimoGiro = True
			End If
			If Solo4.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=4"
				PrimoGiro = True
			End If
			If Solo5.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=1 Or IdTipoAnagrafica=3  Or IdTipoAnagrafica=10"
				PrimoGiro = True
			End If
			If Solo6.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=5 "
				PrimoGiro = True
			End If
			If PrimoGiro = False Then
			Else
				If PrimoGiro = True Then
					sql = sql & " ) "
				End If
			End If
		Else
			If Excl1.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=7"
			End If
			If Excl2.Checked Then
				sql = sql & vbCrLf & " And Not IdTipoAnagrafica = 19"
			End If
			If Excl3.Checked Then
				sql = sql & vbCrLf & " AND Not  IdTipoAnagrafica=2"
			End If
			If Excl4.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=4"
			End If
			If Excl5.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=5"
			End If

		End If


		' One row per supplier. HAVING drops suppliers whose unpaid remainder is zero or negative.
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " P.IdFornitore, "
		sql = sql & vbCrLf & " NomeSocietà"
		sql = sql & vbCrLf & " HAVING (sum(P.importopagamento-P.importopagato) > 0)"
		sql = sql & vbCrLf & " order by nomesocietà"
		' The query result is loaded into the Elenco table and bound through a BindingSource. The
		' command text is kept in StringaExportDataGrid1 before execution.
		Apri_Cs()

		Elenco = New DataTable()
		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		StringaExportDataGrid1 = Command01.CommandText
		Elenco.Clear()
		Elenco.Load(Command01.ExecuteReader)
		Command01.Dispose()
		DataGrid1.InitializeLifetimeService()
		Dim SourceGrid1 As New BindingSource(Elenco, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = SourceGrid1
		If DataGrid1.DataSource IsNot Nothing Then
			For Each c As DataGridViewColumn In DataGrid1.Columns
				' Each header becomes a DataGridViewAutoFilterColumnHeaderCell wrapping the old
				' one, which adds filter drop-downs. The font is set per column in pixels.
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

			Next
		End If
		DataGrid1.RowTemplate.Height = 19
		Cs_close(cs, Command01)

		' Column 0 holds P.IdFornitore, the first selected field, and is hidden. Column 1 is the
		' name. Every later column is right-aligned with two decimals.
		DataGrid1.ReadOnly = True
		' larghezza colonne
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns.Item(i).ReadOnly = True
		Next i

		DataGrid1.Columns.Item(0).Visible = False

		DataGrid1.Columns(1).HeaderText = "Nome "
		DataGrid1.Columns(1).ReadOnly = True
		DataGrid1.Columns(1).Width = 285
		For i = 2 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

			DataGrid1.Columns(i).Width = 90

			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
		Next
		'**********************************DATAGRID 2**************************************
		sql = " Select      "
		' DataGrid2 shows one row per due date with the unpaid amount for that date and a running
		' Saldo.
		sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento As Scadenza"
		sql = sql & vbCrLf & " , SUM(FornitoriPagamenti.ImportoPagamento - FornitoriPagamenti.ImportoPagato) As Totale"

		' Saldo sums the remainders of all unblocked instalments due on or before the row's date,
		' with the same P_Ita, P_Sepa and type filters. Example: 100 due on the 10th and 50 on the
		' 15th give Saldo 100 and then 150.
		sql = sql & vbCrLf & " , (Select        SUM(P.ImportoPagamento - P.ImportoPagato) As Totale"
		sql = sql & vbCrLf & "              FROM            FornitoriPagamenti As P INNER JOIN"
		sql = sql & vbCrLf & "                                        contatti As C On C.IdContatto = P.IdFornitore"
		sql = sql & vbCrLf & "              WHERE   (P.DataPagamento <= Fornitoripagamenti.Datapagamento) "
		sql = sql & vbCrLf & "              And     (P.Bloccata = 0) "
		If P_Ita Then
			sql = sql & vbCrLf & "AND C.IdStato =1"
		End If
		If P_Sepa Then
			sql = sql & vbCrLf & "AND EXISTS (SELECT IdStato from Stati where Sepa = 1 and IdStato = C.idstato)"
		End If

		PrimoGiro = False
		If Solo1.Checked Or Solo2.Checked Or Solo3.Checked Or Solo4.Checked Or Solo5.Checked Or Solo6.Checked Then
			If Solo1.Checked Then
				sql = sql & vbCrLf & " And (IdTipoAnagrafica=7"
				PrimoGiro = True
			End If
			If Solo2.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=19"
				PrimoGiro = True
			End If
			If Solo3.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=2"
				PrimoGiro = True
			End If
			If Solo4.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=4"
				PrimoGiro = True
			End If
			If Solo5.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=1 Or IdTipoAnagrafica=3  Or IdTipoAnagrafica=10"
				PrimoGiro = True
			End If
			If Solo6.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=5 "
				PrimoGiro = True
			End If
			If PrimoGiro = False Then
			Else
				If PrimoGiro = True Then
					sql = sql & " ) "
				End If
			End If
		Else
			If Excl1.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=7"
			End If
			If Excl2.Checked Then
				sql = sql & vbCrLf & " And Not IdTipoAnagrafica = 19"
			End If
			If Excl3.Checked Then
				sql = sql & vbCrLf & " AND Not  IdTipoAnagrafica=2"
			End If
			If Excl4.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=4"
			End If
			If Excl5.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=5"
			End If

		End If


		' This closes the correlated subquery. The CheckEstero state and the date cutoff that
		' follow apply only to the outer rows.
		sql = sql & vbCrLf & " ) As Saldo"

		sql = sql & vbCrLf & " FROM FornitoriPagamenti "
		sql = sql & vbCrLf & " INNER JOIN  contatti As C On C.IdContatto = FornitoriPagamenti.IdFornitore"
		sql = sql & vbCrLf & " WHERE  "
		sql = sql & vbCrLf & " (FornitoriPagamenti.Bloccata = 0) "
		' In this grid CheckEstero chooses between suppliers with IdStato above 1 and suppliers
		' with IdStato equal to 1.
		If CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & "And C.IdStato >1"
		Else
			sql = sql & vbCrLf & "And C.IdStato =1"
		End If
		If Not IsNt(Data.Text) Then sql = sql & vbCrLf & "AND ( Datapagamento <=" & ModuliUniversali.StringaData(Data.Text) & ")"

		PrimoGiro = False
		If Solo1.Checked Or Solo2.Checked Or Solo3.Checked Or Solo4.Checked Or Solo5.Checked Or Solo6.Checked Then
			If Solo1.Checked Then
				sql = sql & vbCrLf & " And (IdTipoAnagrafica=7"
				PrimoGiro = True
			End If
			If Solo2.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=19"
				PrimoGiro = True
			End If
			If Solo3.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=2"
				PrimoGiro = True
			End If
			If Solo4.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=4"
				PrimoGiro = True
			End If
			If Solo5.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=1 Or IdTipoAnagrafica=3  Or IdTipoAnagrafica=10"
				PrimoGiro = True
			End If
			If Solo6.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=5 "
				PrimoGiro = True
			End If
			If PrimoGiro = False Then
			Else
				If PrimoGiro = True Then
					sql = sql & " ) "
				End If
			End If
		Else
			If Excl1.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=7"
			End If
			If Excl2.Checked Then
				sql = sql & vbCrLf & " And Not IdTipoAnagrafica = 19"
			End If
			If Excl3.Checked Then
				sql = sql & vbCrLf & " AND Not  IdTipoAnagrafica=2"
			End If
			If Excl4.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=4"
			End If
			If Excl5.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=5"
			End If

		End If

		' Dates whose summed remainder is not positive are left out.
		sql = sql & vbCrLf & " GROUP BY FornitoriPagamenti.DataPagamento"
		sql = sql & vbCrLf & " HAVING        (SUM(FornitoriPagamenti.ImportoPagamento - FornitoriPagamenti.ImportoPagato) > 0)"
		sql = sql & vbCrLf & " ORDER BY Scadenza"
		Apri_Cs()
		Portafoglio = New DataTable()
		Command02 = cs.CreateCommand
		Command02.CommandText = sql
		StringaExportDataGrid2 = Command02.CommandText
		Portafoglio.Clear()
		Portafoglio.Load(Command02.ExecuteReader)
		Command02.Dispose()
		DataGrid2.InitializeLifetimeService()
		Dim SourceGrid2 As New BindingSource(Portafoglio, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = SourceGrid2

		If DataGrid2.DataSource IsNot Nothing Then
			For Each c As DataGridViewColumn In DataGrid2.Columns
				c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)

				c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

			Next
		End If
		DataGrid2.RowTemplate.Height = 19
		Cs_close(cs, Command02)

		' Column 0 is the due date, column 1 the daily total and column 2 Saldo. The two amounts
		' use a thousands separator and two decimals.
		DataGrid2.ReadOnly = True
		' larghezza colonne
		DataGrid2.Columns(0).Width = 70
		DataGrid2.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		DataGrid2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid2.Columns(1).Width = 90
		DataGrid2.Columns(1).DefaultCellStyle.Format = "#,##0.00"
		DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		DataGrid2.Columns(2).Width = 95
		DataGrid2.Columns(2).DefaultCellStyle.Format = "#,##0.00"

		' Header translation runs after binding because the columns exist only once the DataSource
		' is set.
		TraduciPFormsCondDG_14.TraduciFormDataGrid_PagamentiEmissione()
		On Error Resume Next

		' Positions saved before the reload are applied again. If the new list is shorter, the
		' out-of-range index raises an error that On Error Resume Next skips.
		Me.DataGrid1.Rows(0).Selected = False
		If IsNt(PosDgv1) = False Then
			Me.DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			Me.DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			Me.DataGrid1.Rows(0).Selected = False
			Me.DataGrid1.Rows(PosDgv1).Selected = True
		End If
		If IsNt(PosDgv2) = False Then
			Me.DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
			Me.DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
			Me.DataGrid2.Rows(0).Selected = False
			Me.DataGrid2.Rows(PosDgv2).Selected = True
		End If
		' Keeps the total label and the amount box in step with the lists just loaded.
		CalcolaTotale()
	End Sub
	''' <summary>
	''' Selecting the whole text on entry means a new amount replaces the old one.
	''' </summary>
	Private Sub ImportoEmissione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoEmissione.Enter
		With ImportoEmissione
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab cleans and formats the amount. Focus moves to Command2 only when this block
	''' raised no error.
	''' </summary>
	Private Sub ImportoEmissione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoEmissione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			On Error Resume Next
			' Err is cleared first so only an error raised by the formatting below affects where
			' focus goes.
			Err.Clear()

			' An empty box becomes 0.00. Otherwise the text passes through ControllaVirgola and
			' FormatNumber with two decimals.
			If IsNt(ImportoEmissione.Text) = False Then
				ImportoConVirgola = ImportoEmissione.Text
				ErrorHandling.ControllaVirgola(ImportoConVirgola)
				ImportoEmissione.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				ImportoEmissione.Text = FormatNumber(0, 2)
			End If

			' The choice uses IsNt on Err.Number. One outcome moves on to Command2 and the other
			' keeps the user in the amount box.
			If IsNt(Err.Number) Then
				Command2.Focus()
			Else
				ImportoEmissione.Focus()
			End If
		End If 'KeyAscii = 13 Or KeyAscii = 9
	End Sub

	''' <summary>
	''' Stores the DataGrid2 scroll and selection position for the next Ridimensiona. Errors, e.g.
	''' with no current row, are ignored.
	''' </summary>
	Private Sub DataGrid2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.Click
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart2 = Me.DataGrid2.FirstDisplayedScrollingRowIndex
		PosDgv2 = Me.DataGrid2.CurrentRow.Index
	End Sub

	''' <summary>
	''' Keeps CheckEstero and the flags consistent, then reloads the lists. A check state set
	''' anywhere in code also runs this handler.
	''' </summary>
	Private Sub CheckEstero_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckEstero.CheckedChanged


		' A bank with a currency other than 1001 keeps CheckEstero ticked. Re-ticking it inside
		' the handler raises CheckedChanged once more before the lines below run.
		If C_val <> 1001 And C_val > 0 Then
			CheckEstero.CheckState = CheckState.Checked
		End If

		' Foreign payments exclude SEPA, so ticking this box clears P_Sepa and unticks CheckSepa.
		If CheckEstero.CheckState = 1 Then
			P_Estero = True
			P_Sepa = False
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
		Else
			P_Estero = False
		End If

		On Error Resume Next
		' Puts the bank name back into the combo, then rebuilds both grids with the new country
		' setting.
		DataCombo1.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", Id_banca)
		Ridimensiona()
	End Sub


	''' <summary>
	''' Deletes every schedule, debt and instalment row of the supplier last double-clicked, then
	''' regenerates them through CaricaDebitiScad and reloads the lists.
	''' </summary>
	Private Sub Command9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command9.Click

		Dim D34 As Double
		If IsNt(C_fornitore) Then Exit Sub
		' DefaultButton2 makes No the default answer, so pressing Enter cancels the deletion.
		If MsgBox(S_Sicuro() & vbCrLf & S_Distrugge(), MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then Exit Sub
		' The deletes run in this order on the same C_fornitore before CaricaDebitiScad rebuilds
		' data for that supplier.
		EseguiSqlComm("delete from fornitoripagamenti where  idfornitore= " & C_fornitore)
		EseguiSqlComm("delete from fornitoridebiti  where idfornitore= " & C_fornitore)
		EseguiSqlComm("delete from FornitoriRatePagamenti where idfornitore= " & C_fornitore)
		D34 = F_IdTipoAnagrafica(C_fornitore)
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		CaricaDebitiScad(C_fornitore)
		Ridimensiona()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Blocks every instalment in this workstation's batch table, so they leave the lists. It is
	''' the reverse of the release done in Load and CaricaImporti.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		On Error Resume Next

		sql = "update fornitoripagamenti set bloccata = 1 where Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
		sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id) "
		cn.Execute(sql)

		Ridimensiona()
	End Sub


	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		' F12 puts the height of the rows shown, and of rows created later, back to 19.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		End If

	End Sub


	Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
		On Error Resume Next
		If DataGrid2 Is Nothing Then
			Exit Sub
		End If
		' Same F12 reset to a row height of 19 for DataGrid2.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next

		End If
	End Sub


	''' <summary>
	''' Each Excl box clears its matching Solo box when ticked. Any ticked Solo box would otherwise
	''' make the Excl boxes ignored.
	''' </summary>
	Private Sub Excl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Excl1.Click
		If Excl1.CheckState = System.Windows.Forms.CheckState.Checked Then
			Solo1.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		Ridimensiona()
	End Sub

	Private Sub Excl2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Excl2.Click
		If Excl2.CheckState = System.Windows.Forms.CheckState.Checked Then
			Solo2.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		Ridimensiona()
	End Sub

	Private Sub Excl3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Excl3.Click
		If Excl3.CheckState = System.Windows.Forms.CheckState.Checked Then
			Solo3.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		Ridimensiona()
	End Sub

	Private Sub Excl4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Excl4.Click
		If Excl4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Solo4.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		Ridimensiona()
	End Sub

	''' <summary>
	''' Excl5 clears Solo6 rather than a Solo5 box, because Solo6 is the filter that adds
	''' IdTipoAnagrafica=5, the type Excl5 excludes.
	''' </summary>
	Private Sub Excl5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Excl5.Click
		If Excl5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Solo6.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		Ridimensiona()
	End Sub

	''' <summary>
	''' Solo1 clears Excl1 and Solo5 and forces foreign, non-SEPA payments. Ticking CheckEstero runs
	''' its CheckedChanged reload before this method's own Ridimensiona.
	''' </summary>
	Private Sub Solo1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Solo1.Click
		If Solo1.CheckState = System.Windows.Forms.CheckState.Checked Then
			Excl1.CheckState = System.Windows.Forms.CheckState.Unchecked
			Solo5.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
			P_Sepa = False
		End If
		Ridimensiona()
	End Sub

	Private Sub Solo2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Solo2.Click
		If Solo2.CheckState = System.Windows.Forms.CheckState.Checked Then
			Excl2.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		Ridimensiona()
	End Sub

	''' <summary>
	''' Solo3 follows the same rules as Solo1: clear Excl3 and Solo5, tick CheckEstero, clear SEPA.
	''' </summary>
	Private Sub Solo3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Solo3.Click
		If Solo3.CheckState = System.Windows.Forms.CheckState.Checked Then
			Excl3.CheckState = System.Windows.Forms.CheckState.Unchecked
			Solo5.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Unchecked
			P_Sepa = False
		End If
		Ridimensiona()
	End Sub

	Private Sub ScadenziariRegistrazionePagamenti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


	End Sub

	''' <summary>
	''' Solo4 implies SEPA payments in currency 1001, so both flags are set. Ticking CheckSepa in
	''' code does not run CheckSepa_Click.
	''' </summary>
	Private Sub Solo4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Solo4.Click
		If Solo4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Excl4.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked
			P_Sepa = True
			P_euro = True
		End If
		Ridimensiona()
	End Sub

	''' <summary>
	''' All three payment-type flags are cleared first. When the box is ticked, SEPA, the currency
	''' box and the exclusion of the Solo1/Solo3 types are set. Unticking leaves the other boxes as
	''' they are.
	''' </summary>
	Private Sub CheckSepa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSepa.Click

		P_Sepa = False
		P_euro = False
		P_Estero = False
		If CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked Then
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked
			CheckEuro.CheckState = System.Windows.Forms.CheckState.Checked
			' Unticking CheckEstero raises its CheckedChanged handler, which reads C_val and
			' reloads the grids before the remaining lines here run.
			CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked
			P_Sepa = True
			P_euro = True
			P_Estero = False
			Solo1.CheckState = System.Windows.Forms.CheckState.Unchecked
			Solo3.CheckState = System.Windows.Forms.CheckState.Unchecked
			Excl1.CheckState = System.Windows.Forms.CheckState.Checked
			Excl3.CheckState = System.Windows.Forms.CheckState.Checked

			' A bank currency above 1001 cannot serve SEPA, so the bank and currency are reset to
			' 0 and the combo text is reloaded for that id.
			If C_val > 1001 Then
				C_val = 0
				Id_banca = 0
				DataCombo1.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", Id_banca)

			End If
		End If
		Ridimensiona()
	End Sub

	Private Sub CheckSoloITA_Click(sender As Object, e As EventArgs) Handles CheckSoloITA.Click
		' P_Ita follows the box. Ticking it also ticks CheckSepa and unticks CheckEstero, but
		' P_Sepa is only updated later, when Command2_Click reads CheckSepa.
		P_Ita = False
		If CheckSoloITA.CheckState = System.Windows.Forms.CheckState.Checked Then
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked
			CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked
			P_Ita = True
			Solo1.CheckState = System.Windows.Forms.CheckState.Unchecked
			Solo3.CheckState = System.Windows.Forms.CheckState.Unchecked
			Excl1.CheckState = System.Windows.Forms.CheckState.Checked
			Excl3.CheckState = System.Windows.Forms.CheckState.Checked
		End If
		Ridimensiona()
	End Sub

	Private Sub CheckEuro_Click(sender As Object, e As EventArgs) Handles CheckEuro.Click
		' P_euro simply mirrors the box. It affects the account list and the PagInEuro value
		' written by CaricaImporti.
		P_euro = False
		If CheckEuro.CheckState = System.Windows.Forms.CheckState.Checked Then
			P_euro = True
		End If
		Ridimensiona()
	End Sub

	Private Sub Solo5_Click(sender As Object, e As EventArgs) Handles Solo5.Click
		' Both flags are cleared first. Ticking Solo5 turns on SEPA and P_euro. Unticking it
		' leaves the CheckSepa box ticked while P_Sepa stays False.
		P_Sepa = False
		P_euro = False
		If Solo5.CheckState = System.Windows.Forms.CheckState.Checked Then
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked
			P_Sepa = True
			P_euro = True
		End If
		Ridimensiona()
	End Sub

	Private Sub Solo6_Click(sender As Object, e As EventArgs) Handles Solo6.Click
		' Solo6 behaves like Solo5 and also clears Excl5, which would otherwise exclude the same
		' type.
		P_Sepa = False
		P_euro = False
		If Solo6.CheckState = System.Windows.Forms.CheckState.Checked Then
			Excl5.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckSepa.CheckState = System.Windows.Forms.CheckState.Checked
			P_Sepa = True
			P_euro = True
		End If
		Ridimensiona()
	End Sub

	''' <summary>
	''' Rebuilds this workstation's batch table from scratch, copies every instalment that passes
	''' the filters into it with supplier and bank details, and blocks those instalments.
	''' Command2_Click calls it before opening PagamentiEmissione1.
	''' </summary>
	Private Sub CaricaImporti()

		On Error Resume Next
		' Releases the rows held by this workstation's previous batch. It must run before the DROP
		' because it reads the old table. Errors are ignored so a missing table on first use does
		' not stop the rebuild. A row flagged Emetti = 1 in the issued table stays blocked.
		sql = "update fornitoripagamenti set bloccata = 0 where Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
		sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id) "
		sql = sql & vbCrLf & " and not Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti where IdScadenziario = fornitoripagamenti.id and Emetti =1) "
		cn.Execute(sql)

		' Dropping the old table fails harmlessly when it does not exist, since errors are still
		' resumed here.
		sql = " DROP TABLE FornitoriPreparaPagamenti" & NomePc
		cn.Execute(sql)
		' From here on, each failing statement goes to Errore, which reports it and carries on
		' with the next step.
		On Error GoTo Errore

		' The table name ends in NomePc, so each workstation keeps its own batch. IdAutonumber
		' numbers the rows in insert order.
		sql = " CREATE TABLE FornitoriPreparaPagamenti" & NomePc
		sql = sql & vbCrLf & " ("
		sql = sql & vbCrLf & " IdAutonumber int NOT NULL identity(1,1)"
		sql = sql & vbCrLf & " , IdScadenziario int NULL"
		sql = sql & vbCrLf & " , Iddebito int NULL"
		sql = sql & vbCrLf & " , idTransazione int NULL"
		sql = sql & vbCrLf & "  , CodiceSia char (5) NULL"
		sql = sql & vbCrLf & "  , MioIBAN nvarchar (50) NULL"
		sql = sql & vbCrLf & "  , MioAbi nvarchar (5) NULL"
		sql = sql & vbCrLf & "  , MioCab nvarchar (5) NULL"
		sql = sql & vbCrLf & "  , MioCin nvarchar (3) NULL"
		sql = sql & vbCrLf & "  , MioCCorrente nvarchar (12) NULL"
		sql = sql & vbCrLf & "  , MIOSwift  char(11) NULL"
		sql = sql & vbCrLf & " , IdFornitore int NULL"
		sql = sql & vbCrLf & " , idprogettoRendiconto int NULL"
		sql = sql & vbCrLf & " , IdSedeCompetenza int NULL"
		sql = sql & vbCrLf & " , NumeroFattura nvarchar(50) NULL"
		sql = sql & vbCrLf & " , DataFattura smalldatetime NULL"
		sql = sql & vbCrLf & " , DataEmissione smalldatetime NULL"
		sql = sql & vbCrLf & " , DataPresentazione smalldatetime NULL"
		sql = sql & vbCrLf & " , DataScadenza smalldatetime NULL"

		sql = sql & vbCrLf & " , ImportoPagamento Decimal (18,2) NULL"
		sql = sql & vbCrLf & " , ImportoRitenuta Decimal (18,2) NOT NULL Default 0"
		sql = sql & vbCrLf & " , ImportoPagamentoVal Decimal (18,2) NULL"
		sql = sql & vbCrLf & " , ImportoRitenutaVal Decimal (18,2) NOT NULL Default 0"
		sql = sql & vbCrLf & " , TassoC decimal(18,4) NULL"
		sql = sql & vbCrLf & " , IDValuta int NULL"
		sql = sql & vbCrLf & " , PagInEuro Bit Not NULL Default 0 "
		sql = sql & vbCrLf & " , IDValutaOr int NULL"
		sql = sql & vbCrLf & " , IDBanca int NULL"
		sql = sql & vbCrLf & " , Note Nvarchar(Max) NULL"
		sql = sql & vbCrLf & " , NumeroPagamento int NULL"
		sql = sql & vbCrLf & " , Abi nvarchar(5) NULL"
		sql = sql & vbCrLf & " , Cab nvarchar(5) NULL"
		sql = sql & vbCrLf & " , CCorrente nvarchar(12) NULL"
		sql = sql & vbCrLf & " , Cin nvarchar(5) NULL"
		sql = sql & vbCrLf & " , Iban char(50) NULL"
		sql = sql & vbCrLf & " , SWIFT char(50) NULL"

		sql = sql & vbCrLf & " , Banca char(100) NULL"
		sql = sql & vbCrLf & " , Sportello char(100) NULL"


		sql = sql & vbCrLf & " , Intestatario  nvarchar(50) NULL"
		sql = sql & vbCrLf & " , Description nvarchar(60) NULL"
		sql = sql & vbCrLf & " , Emetti  Bit Not Null default 0"
		sql = sql & vbCrLf & " , Sepa  Bit Not Null default 0"
		sql = sql & vbCrLf & " , Estero  Bit Not Null default 0"

		sql = sql & vbCrLf & " , Pagato Bit Not Null default 0"
		sql = sql & vbCrLf & " , Manuale smallint Not Null default 0"
		sql = sql & vbCrLf & " , Presentata Bit Not Null default 0"
		sql = sql & vbCrLf & " , NumeroDistinta  int NULL"
		' Dati Anagrafici Fornitore
		sql = sql & vbCrLf & "  , NomeSocietà nvarchar (50) NULL"
		sql = sql & vbCrLf & "  , Indirizzo nvarchar (100) NULL"
		sql = sql & vbCrLf & "  , Città nvarchar (50) NULL"
		sql = sql & vbCrLf & "  , StatoOProvincia nvarchar (20) NULL"
		sql = sql & vbCrLf & "  , CAP nvarchar (20) NULL"
		sql = sql & vbCrLf & "  , IdStato int  NULL"
		sql = sql & vbCrLf & "  , Codicefiscale nvarchar (16) NULL"
		sql = sql & vbCrLf & "  , PartitaIva nvarchar (13) NULL"
		sql = sql & vbCrLf & "  , NumCVS  char(5) NULL"
		sql = sql & vbCrLf & "  , BancaCVS  char(5) NULL"
		sql = sql & vbCrLf & "  , CausCVS  char(5) NULL"
		sql = sql & vbCrLf & "  , ImpScaricoCVS  Decimal(17,2) NULL"
		sql = sql & vbCrLf & "  , IndDechiarazione  char(1) NULL"
		sql = sql & vbCrLf & "  , TipoResa  char(1) NULL"
		sql = sql & vbCrLf & "  , SpeseCif  Decimal(17,2) NULL"
		sql = sql & vbCrLf & "  , PaeseBen  char(3) NULL"

		sql = sql & vbCrLf & "  , ContoAnticipi Bit Not NULL Default 0 "

		sql = sql & vbCrLf & "  , DataDocCVS  smalldatetime NULL"
		sql = sql & vbCrLf & "  , TipoDocS  char(3) NULL"
		sql = sql & vbCrLf & "  , DataDogana  smalldatetime NULL"
		sql = sql & vbCrLf & "  , IdContoD int  NULL"
		sql = sql & vbCrLf & "  , IdContoF int  NULL"
		sql = sql & vbCrLf & "  , IdContoRF int  NULL"

		sql = sql & vbCrLf & " )"
		cn.Execute(sql)
		sql = " delete from  FornitoriPreparaPagamenti" & NomePc
		cn.Execute(sql)
		' Zeroing NULL paid amounts, in euro and in currency, keeps the remainders computed below
		' from becoming NULL.
		cn.Execute("update fornitoripagamenti set importopagato =0 where importopagato is null")
		cn.Execute("update fornitoripagamenti set importopagatoVal =0 where importopagatoVal is null")

		' D1 is the date typed in the box without a time part, and it is used as the due-date
		' cutoff.
		Dim D1 As Date = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(Data.Text)))

		' Example of one copied row: an instalment of 1000 with 400 paid goes in with
		' ImportoPagamento 600 and ImportoRitenuta 0. DataEmissione and DataPresentazione are both
		' the typed date, and DataScadenza is its DataPagamento.
		sql = "INSERT INTO FornitoriPreparaPagamenti" & NomePc & "(  "
		sql = sql & vbCrLf & " IdScadenziario   "
		sql = sql & vbCrLf & "  , Iddebito   "
		sql = sql & vbCrLf & "  , idTransazione   "
		sql = sql & vbCrLf & "  , IdFornitore   "
		sql = sql & vbCrLf & "  , idprogettoRendiconto   "
		sql = sql & vbCrLf & "  , IdSedeCompetenza   "
		sql = sql & vbCrLf & "  , NumeroFattura   "
		sql = sql & vbCrLf & "  , DataFattura"
		sql = sql & vbCrLf & "  , DataEmissione"
		sql = sql & vbCrLf & "  , DataPresentazione"
		sql = sql & vbCrLf & "  , DataScadenza"

		sql = sql & vbCrLf & "  , ImportoPagamento"
		sql = sql & vbCrLf & "  , ImportoRitenuta"
		sql = sql & vbCrLf & "  , ImportoPagamentoVal"
		sql = sql & vbCrLf & "  , ImportoRitenutaVal"
		sql = sql & vbCrLf & "  , IDValuta   "
		sql = sql & vbCrLf & "  , IDValutaOr   "
		sql = sql & vbCrLf & "  , PagInEuro   "
		sql = sql & vbCrLf & "  , Estero   "
		sql = sql & vbCrLf & "  , Sepa   "
		sql = sql & vbCrLf & "  , TassoC   "
		sql = sql & vbCrLf & "  , IDBanca   "
		sql = sql & vbCrLf & "  , Pagato"
		sql = sql & vbCrLf & "  , Presentata"
		sql = sql & vbCrLf & "  , NumeroPagamento   "
		sql = sql & vbCrLf & "  , Abi   "
		sql = sql & vbCrLf & "  , Cab   "
		sql = sql & vbCrLf & "  , CCorrente   "
		sql = sql & vbCrLf & "  , Cin   "
		sql = sql & vbCrLf & "  , Iban   "
		sql = sql & vbCrLf & "  , SWIFT   "

		sql = sql & vbCrLf & "  , Banca   "
		sql = sql & vbCrLf & "  , Sportello   "


		sql = sql & vbCrLf & "  , Intestatario"
		' Dati Anagrafici Fornitore
		sql = sql & vbCrLf & "  , NomeSocietà "
		sql = sql & vbCrLf & "  , Indirizzo "
		sql = sql & vbCrLf & "  , Città "
		sql = sql & vbCrLf & "  , StatoOProvincia "
		sql = sql & vbCrLf & "  , CAP "
		sql = sql & vbCrLf & "  , IdStato "
		sql = sql & vbCrLf & "  , Codicefiscale "
		sql = sql & vbCrLf & "  , PartitaIva "
		sql = sql & vbCrLf & "  , Emetti "
		sql = sql & vbCrLf & "  , Manuale "
		sql = sql & vbCrLf & ")"


		sql = sql & vbCrLf & " SELECT     "
		sql = sql & vbCrLf & "  FornitoriPagamenti.ID"
		sql = sql & vbCrLf & "  , FornitoriPagamenti.IdDebito "
		sql = sql & vbCrLf & "  , FornitoriPagamenti.idTransazione "
		sql = sql & vbCrLf & "  , FornitoriPagamenti.IdFornitore"
		sql = sql & vbCrLf & " , (SELECT IdProgettorendiconto from Partitadoppia where idTransazione = FornitoriPagamenti.idTransazione)"
		sql = sql & vbCrLf & " , (SELECT IdSedeCompetenza from Partitadoppia where idTransazione = FornitoriPagamenti.idTransazione)"
		sql = sql & vbCrLf & "  , FornitoriPagamenti.numerofattura "
		sql = sql & vbCrLf & "  , FornitoriPagamenti.IdData"
		sql = sql & vbCrLf & " ," & StringaData(Data.Text)
		sql = sql & vbCrLf & " ," & StringaData(Data.Text)
		sql = sql & vbCrLf & "  , FornitoriPagamenti.DataPagamento"

		sql = sql & vbCrLf & "  , FornitoriPagamenti.ImportoPagamento-FornitoriPagamenti.ImportoPagato"
		sql = sql & vbCrLf & "  , 0"
		sql = sql & vbCrLf & "  , ImportoPagamentoVal"
		sql = sql & vbCrLf & "  , 0"
		' IDValuta gets the bank currency C_val, while IDValutaOr keeps the currency recorded on
		' the instalment itself.
		sql = sql & vbCrLf & "  , " & C_val
		sql = sql & vbCrLf & "  , IDValuta   "
		' PagInEuro starts as 1 only when CheckSoloITA is ticked. The P_euro update further down
		' overwrites it for every row.
		If CheckSoloITA.CheckState = System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & "  , 1   "
		Else
			sql = sql & vbCrLf & "  , 0   "
		End If

		' Estero comes straight from the CheckEstero box and Sepa from P_Sepa. Both are fixed for
		' every row of the batch.
		If CheckEstero.CheckState = System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & "  , 1   "
		Else
			sql = sql & vbCrLf & "  , 0   "
		End If
		If P_Sepa = True Then
			sql = sql & vbCrLf & "  , 1   "
		Else
			sql = sql & vbCrLf & "  , 0   "
		End If

		sql = sql & vbCrLf & "  , TassoC   "
		' IDBanca is the chosen bank for every row. Pagato, Presentata and NumeroPagamento all
		' start at 0.
		sql = sql & vbCrLf & "  , " & Id_banca

		sql = sql & vbCrLf & "  , 0"
		sql = sql & vbCrLf & "  , 0"
		sql = sql & vbCrLf & "  , 0"

		sql = sql & vbCrLf & "  , contatti.Abi "
		sql = sql & vbCrLf & "  , contatti.Cab "
		sql = sql & vbCrLf & "  , contatti.CCorrente"
		sql = sql & vbCrLf & "  , contatti.cin "
		sql = sql & vbCrLf & "  , contatti.Iban "
		sql = sql & vbCrLf & "  , contatti.Swift"

		sql = sql & vbCrLf & "  , contatti.Banca"
		sql = sql & vbCrLf & "  , contatti.Sportello"


		sql = sql & vbCrLf & "  , contatti.Intestatario  "
		' Dati Anagrafici Fornitore
		sql = sql & vbCrLf & "  , contatti.NomeSocietà "
		sql = sql & vbCrLf & "  , contatti.Indirizzo "
		sql = sql & vbCrLf & "  , contatti.Città "
		sql = sql & vbCrLf & "  , contatti.StatoOProvincia "
		sql = sql & vbCrLf & "  , contatti.CAP "
		sql = sql & vbCrLf & "  , contatti.IdStato "
		sql = sql & vbCrLf & "  , contatti.Codicefiscale "
		sql = sql & vbCrLf & "  , contatti.PartitaIva "
		sql = sql & vbCrLf & "  , 0"
		sql = sql & vbCrLf & "  , 0 "

		sql = sql & vbCrLf & " FROM FornitoriPagamenti"
		sql = sql & vbCrLf & " INNER JOIN Contatti on Contatti.idContatto =FornitoriPagamenti.IdFornitore"
		sql = sql & vbCrLf & " where     "
		' Rows qualify only if they are unblocked, still have a positive remainder, are due by D1
		' and have no datapagato. Example: an instalment of 500 with 500 paid is left out.
		sql = sql & vbCrLf & " (FornitoriPagamenti.Bloccata IS NULL OR  FornitoriPagamenti.Bloccata = 0) "
		sql = sql & vbCrLf & " AND NOT (importopagamento- importopagato) IS NULL"
		sql = sql & vbCrLf & " AND  (importopagamento- importopagato) > 0"
		sql = sql & vbCrLf & " and datapagamento <= " & ModuliUniversali.StringaData(D1)

		sql = sql & vbCrLf & " and Bloccata =0 "
		sql = sql & vbCrLf & " and datapagato IS NULL "

		' SEPA keeps suppliers in SEPA states. Otherwise, foreign keeps IdStato above 1, and the
		' remaining case keeps only suppliers outside SEPA states. P_Sepa also sets P_Estero False
		' and P_euro True for the PagInEuro step below.
		If P_Sepa Then
			sql = sql & vbCrLf & " AND EXISTS (Select idStato from Stati where Sepa=1 and IdStato= Contatti.IdStato)"
			P_Estero = False
			P_euro = True
		Else
			If P_Estero Then
				sql = sql & vbCrLf & " AND Contatti.IdStato >1"
			Else
				sql = sql & vbCrLf & " AND NOT EXISTS (Select idStato from Stati where Sepa=1 and IdStato= Contatti.IdStato)"
			End If
		End If
		' P_Ita further narrows the batch to suppliers with IdStato 1, on top of the country
		' choice above.
		If P_Ita Then
			sql = sql & vbCrLf & " AND Contatti.IdStato =1"
		End If
		If IsNt(Data.Text) = False Then sql = sql & vbCrLf & "AND ( Datapagamento <=" & ModuliUniversali.StringaData(Data.Text) & ")"

		Dim PrimoGiro As Boolean = False
		If Solo1.Checked Or Solo2.Checked Or Solo3.Checked Or Solo4.Checked Or Solo5.Checked Or Solo6.Checked Then
			If Solo1.Checked Then
				sql = sql & vbCrLf & " And (IdTipoAnagrafica=7"
				PrimoGiro = True
			End If
			If Solo2.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=19"
				PrimoGiro = True
			End If
			If Solo3.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=2"
				PrimoGiro = True
			End If
			If Solo4.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=4"
				PrimoGiro = True
			End If
			If Solo5.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=1 Or IdTipoAnagrafica=3  Or IdTipoAnagrafica=10"
				PrimoGiro = True
			End If
			If Solo6.Checked Then
				If PrimoGiro = True Then
					sql = sql & vbCrLf & " Or "
				Else
					sql = sql & vbCrLf & "And ("
				End If
				sql = sql & "IdTipoAnagrafica=5 "
				PrimoGiro = True
			End If
			If PrimoGiro = False Then
			Else
				If PrimoGiro = True Then
					sql = sql & " ) "
				End If
			End If
		Else
			If Excl1.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=7"
			End If
			If Excl2.Checked Then
				sql = sql & vbCrLf & " And Not IdTipoAnagrafica = 19"
			End If
			If Excl3.Checked Then
				sql = sql & vbCrLf & " AND Not  IdTipoAnagrafica=2"
			End If
			If Excl4.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=4"
			End If
			If Excl5.Checked Then
				sql = sql & vbCrLf & " AND Not IdTipoAnagrafica=5"
			End If

		End If
		' After the insert, the bank currency is read again, so C_val reflects Id_banca even if it
		' was changed elsewhere.
		cn.Execute(sql)
		C_val = 0

		With rrcd0
			.Open("SELECT IdValuta from Banchesedi where idconto = " & Id_banca, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If IsDBNull(.Fields("IdValuta").Value) = False Then C_val = .Fields("IdValuta").Value
			.Close()
		End With
		Valuta.Text = CaricaValore("Valute", "descrizione", "id", C_val)

		' Every batch row gets the currency just read, replacing the value inserted above.
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set IdValuta = " & C_val
		cn.Execute(sql)
		' Blocks the copied instalments, so they vanish from the lists and totals until Load or
		' the next CaricaImporti releases them.
		sql = "update fornitoripagamenti set bloccata = 1 where Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
		sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id) "
		cn.Execute(sql)
		' Description comes from Partitadoppia through the instalment's IdTransazione, one value
		' per transaction.
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set Description =  (SELECT Description from Partitadoppia"
		sql = sql & vbCrLf & " where  IDTransazione = FornitoriPreparaPagamenti" & NomePc & ".IdTransazione) "
		cn.Execute(sql)

		' IBAN Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set MioIBAN = "
		' The paying bank's IBAN is copied from its Banchesedi row. The WHERE clause skips the
		' update when the bank has no value, and the same pattern repeats for SWIFT, ABI, CAB,
		' CIN, account number and ContoAnticipi.
		sql = sql & vbCrLf & " (SELECT Iban from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT Iban from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)
		' SWIFT Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set MioSwift = "
		sql = sql & vbCrLf & " (SELECT Swift from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT Swift from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)

		' ABI Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set MioAbi = "
		sql = sql & vbCrLf & " (SELECT Abi from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT Abi from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)
		' CAB Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set MioCab = "
		sql = sql & vbCrLf & " (SELECT Cab from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT Cab from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)
		' CIN Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set MioCin = "
		sql = sql & vbCrLf & " (SELECT Cin from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT Cin from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)
		' C. Corrente Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set MioCCorrente = "
		sql = sql & vbCrLf & " (SELECT ccorrente from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT ccorrente from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)
		' Anticipo Paga
		sql = "update FornitoriPreparaPagamenti" & NomePc & " set ContoAnticipi = "
		sql = sql & vbCrLf & " (SELECT ContoAnticipi from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) "
		sql = sql & vbCrLf & " WHERE NOT (SELECT ContoAnticipi from Banchesedi where  IDConto = FornitoriPreparaPagamenti" & NomePc & ".IdBanca) IS NULL "
		cn.Execute(sql)

		' PagInEuro follows P_euro, then SEPA forces it to 1. Example: P_euro False with P_Sepa
		' True still ends with PagInEuro 1 and Sepa 1.
		If P_euro = True Then
			sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
			cn.Execute(sql)
		Else
			sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
			cn.Execute(sql)

		End If

		If P_Sepa = True Then
			sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
			cn.Execute(sql)
			sql = "update FornitoriPreparaPagamenti" & NomePc & " set Sepa = 1"
			cn.Execute(sql)
		Else
			sql = "update FornitoriPreparaPagamenti" & NomePc & " set Sepa = 0"
			cn.Execute(sql)

		End If


		' IdContoRF is the idIrpef of the TipoAnagraficaCPartite row linked to the supplier's
		' IdTipoAnagrafica.
		sql = " UPDATE FornitoriPreparaPagamenti" & NomePc & " Set IdContoRF = "
		sql = sql & vbCrLf & " (Select C.idIrpef  "
		sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
		sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
		sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
		sql = sql & vbCrLf & " where CO.IdContatto = FornitoriPreparaPagamenti" & NomePc & ".IdFornitore )"
		cn.Execute(sql)

		' IdContoF is the account set on the supplier's TipoAnagrafica row.
		sql = "UPDATE   FornitoriPreparaPagamenti" & NomePc & "  set  IdContoF = (Select T.IdConto "
		sql = sql & vbCrLf & " From TipoAnagrafica T Inner Join Contatti C ON T.IdTipoAnagrafica = C.IdTipoanagrafica"
		sql = sql & vbCrLf & " where IdContatto = FornitoriPreparaPagamenti" & NomePc & ".idFornitore)"
		cn.Execute(sql)

		' IdContoD copies IdContoF, so it must run after the IdContoF update.
		sql = "UPDATE   FornitoriPreparaPagamenti" & NomePc & "  set  IdContoD = IdContoF "
		cn.Execute(sql)

		Exit Sub

Errore:

		' Shows the error and saves the failing statement through SalvaInTxtComando. Resume Next
		' then continues with the following statement, so one failure does not stop the remaining
		' updates.
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next

	End Sub
	''' <summary>
	''' Sets the captions of the check boxes, labels and Command9 for the client language in
	''' Id_LinguaClient. Errors, e.g. from a control that is missing, are ignored.
	''' </summary>
	Private Sub TraduciFormPagamentiEmissione()
		On Error Resume Next

		Select Case Id_LinguaClient
			Case "EN"
				CheckEstero.Text = "Int.Payment"
				CheckEuro.Text = "In EUR"
				CheckSepa.Text = "SEPA"
				CheckSoloITA.Text = "Italy only"
				Command9.Text = "Rebuild Single Statement"
				Excl1.Text = "Excl. Local Staff"
				Excl2.Text = "Excl. Expat"
				Excl3.Text = "Excl. Local Suppliers"
				Excl4.Text = "Excl. Staff in Force"
				Excl5.Text = "Excl. Staff"

				Label1.Text = "Currency"
				Label21.Text = "Submit Payments"

				lblLabels0.Text = "Due Date"

				lblLabels1.Text = "Account"

				lblLabels2.Text = "Amount of Payments"

				lblLabels3.Text = "Total duty"


				Solo1.Text = "Local Staff"
				Solo2.Text = "Expat"
				Solo3.Text = "Suppliers on Field"
				Solo4.Text = "Staff"
				Solo5.Text = "Ita suppliers"
				Solo6.Text = "Staff"

			Case "ES"
				CheckEstero.Text = "Pago al estero"
				CheckEuro.Text = "En euros"
				CheckSepa.Text = "SEPA"
				CheckSoloITA.Text = "solo Italia"


				Command9.Text = "Reconstruir 1 F."
				Excl1.Text = "Excl. Equipe local"
				Excl2.Text = "Excl. Expatriado"
				Excl3.Text = "Excl. Fornecedores locais"
				Excl4.Text = "Excl. Estado-Maior em Força"
				Excl5.Text = "Excl. Funcionários"

				Label1.Text = "Moneda"
				Label21.Text = "Emisión Pagos"

				lblLabels0.Text = "Fecha límite"
				lblLabels1.Text = "Cuenta"
				lblLabels2.Text = "Monto de pagos"
				lblLabels3.Text = "Deber total"


				Solo1.Text = "Personal Local"
				Solo2.Text = "Expatriado"
				Solo3.Text = "Fornecedores em campo"
				Solo4.Text = "Funcionários"
				Solo5.Text = "Fornecedores de Itá"
				Solo6.Text = "Funcionários"
			Case "PO"
				CheckEstero.Text = "Pago Internacional"
				CheckEuro.Text = "Em euros"
				CheckSepa.Text = "SEPA"
				CheckSoloITA.Text = "Apenas Itália"


				Command9.Text = "Reconstruir um F."
				Excl1.Text = "Excl. Personal local"
				Excl2.Text = "Excl. expatriado"
				Excl3.Text = "Excl. Proveedores locales"
				Excl4.Text = "Excl. Personal en vigor"
				Excl5.Text = "Excl. Personal"

				Label1.Text = "Moeda"
				Label21.Text = "Emissão Pagamentos"

				lblLabels0.Text = "Expiração"
				lblLabels1.Text = "Conta"
				lblLabels2.Text = "Pagamentos Montante"
				lblLabels3.Text = "Do direito total"


				Solo1.Text = "Staff local"
				Solo2.Text = "expatriado"
				Solo3.Text = "Proveedores en el campo"
				Solo4.Text = "Personal"
				Solo5.Text = "Proveedores ita"
				Solo6.Text = "Personal"
			Case "FR"
				CheckEstero.Text = "Paiement international"
				CheckEuro.Text = "En euros"
				CheckSepa.Text = "SEPA"
				CheckSoloITA.Text = "Italie uniquement"


				Command9.Text = "Reconstruire 1 F."
				Excl1.Text = "Excl. Personnel local"
				Excl2.Text = "Excl. Expatrié"
				Excl3.Text = "Excl. Fournisseurs locaux"
				Excl4.Text = "Excl. Personnel en vigueur"
				Excl5.Text = "Excl. Personnel"

				Label1.Text = "Devise"
				Label21.Text = "Emission paiement"

				lblLabels0.Text = "Date Limite"
				lblLabels1.Text = "Compte"
				lblLabels2.Text = "Montant Paiements"
				lblLabels3.Text = "Droit total"

				Solo1.Text = "Personnel local"
				Solo2.Text = "Expatrié"
				Solo3.Text = "Fournisseurs Locales"
				Solo4.Text = "Personnel"
				Solo5.Text = "Fournisseurs ita"
				Solo6.Text = "Personnel"

			' Any language code other than EN, ES, PO or FR gets the Italian captions.
			Case Else
				CheckEstero.Text = "Pag. Estero"
				CheckEuro.Text = "In Euro"
				CheckSepa.Text = "Pag. SEPA"
				CheckSoloITA.Text = "Solo Italia"


				Command9.Text = "Ricostruisci 1 F."
				Excl1.Text = "Excl. Local Staff"
				Excl2.Text = "Excl. Expat"
				Excl3.Text = "Excl. Fornitori Loco"
				Excl4.Text = "Excl. Dipendenti"
				Excl5.Text = "Excl. Collaboratori"

				Label1.Text = "Valuta"
				Label21.Text = "Emissione Pagamenti"

				lblLabels0.Text = "Scadenza"
				lblLabels1.Text = "Conto"
				lblLabels2.Text = "Importo Pagamenti"
				lblLabels3.Text = "Totale Scaduto"

				Solo1.Text = "Local Staff"
				Solo2.Text = "Expat"
				Solo3.Text = "Fornitori Loco"
				Solo4.Text = "Dipendenti"
				Solo5.Text = "Forn. Italia"
				Solo6.Text = "Collaboratori"

		End Select


	End Sub


	''' <summary>
	''' On closing, Back_Form runs with errors ignored, so a failure there cannot block the close.
	''' </summary>
	Private Sub PagamentiEmissione_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub
End Class
