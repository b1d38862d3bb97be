' Handles Ctrl-key shortcuts on the DataGridAICS grid when NomeContabilità is partitadoppia. Each
' shortcut reads the current row's transaction number, seat, account, contact, project, currency
' and amounts into shared variables. It then either opens another form and hides this one, deletes
' the transaction, prints a cover, or sets the spunta flag on every listed row in the database.
' Before dispatching on KeyCode, the handler saves the grid position and resets the shared ids and
' filters. Errors jump to a label that resumes at the next statement, so a failing step is
' skipped, except during the deletion checks, which use L1.
Partial Friend Class MovimentiFiltri_Pd
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "

	Private Sub DataGridAICS_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridAICS.KeyUp
		' This trap is active for most of the handler, and its label answers with Resume Next, so
		' a statement that throws is skipped and execution carries on with the following one.
		On Error GoTo err_DataGridAICS_KeyUp

		If DataGridAICS Is Nothing Then Exit Sub
		If IsNt(DataGridAICS.Rows.Count) Then Exit Sub

		' The scroll position and current row are saved on every key-up, even one that is not a
		' shortcut, so another form can restore the grid view later.
		PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
		PosDgvAICS = DataGridAICS.CurrentRow.Index

		' C_rig mirrors the current row here, but the Ctrl+X and Ctrl+Z branches reuse it as their
		' loop counter and leave it equal to the row count.
		C_rig = PosDgvAICS


		' LCase makes the comparison case-insensitive, so any capitalisation of partitadoppia
		' enables the shortcuts; any other ledger stops here after the position is saved.
		If LCase(NomeContabilità) <> "partitadoppia" Then Exit Sub

		If IsNt(eventArgs.KeyCode) Then Exit Sub
		' Only key-ups with Control held go on, so plain typing in the grid never triggers a
		' shortcut.
		If eventArgs.Control = False Then Exit Sub

		On Error GoTo err_DataGridAICS_KeyUp
		' Key code 219 shows the list of shortcut help texts and returns before the transaction
		' checks below, so it works on any row.
		If eventArgs.KeyCode = 219 Then
			MsgBox(S_Info_DblClick() & vbCrLf &
			S_InfoCtrlB_MoveRcd() & vbCrLf &
			S_InfoCtrlD_Delete() & vbCrLf &
			S_RipPag() & vbCrLf &
			S_InfoCtrlG_EnterAmount() & vbCrLf &
			S_InfoCtrlH_EnterB() & vbCrLf &
			S_InfoCtrlI_EnterRecord() & vbCrLf &
			S_InfoCtrlJ_DivAmount() & vbCrLf &
			S_InfoCtrlL_DivBalance() & vbCrLf &
			S_InfoCtrlM_MoveRcd() & vbCrLf &
			S_InfoCtrlN_ExcDiff() & vbCrLf &
			S_InfoCtrlO_MoveRcd() & vbCrLf &
			S_InfoCtrlPStampaCover() & vbCrLf &
			vbCrLf &
			S_InfoCtrlX_UnFlagAll() & vbCrLf &
			S_InfoCtrlZ_FlagtAll() & vbCrLf)

			Exit Sub
		End If

		' *** ctrl ***

		Dim P_Debito, P_Credito, AccountV, AccountE As Decimal


		Dim V_Debito, V_Credito As Decimal
		Dim V_DebitoE, V_CreditoE As Decimal
		' These locals are reset to 0 on each key-up; the branches below fill only the ones they
		' need.
		P_Debito = 0
		P_Credito = 0
		AccountV = 0
		AccountE = 0


		V_Debito = 0
		V_DebitoE = 0
		V_Credito = 0
		V_CreditoE = 0

		' The shared ids and filters are cleared before every shortcut, so a branch that reads
		' them (Ctrl+M, Ctrl+B, Ctrl+L) sees only what this key press sets or what the row
		' supplies.
		C_ValutaDC = 0
		C_SedeCompetenzaDebitoDC = 0
		C_SedeAmmDebitoDC = 0
		C_ContattoDebitoDC = 0
		P_BadgeOri = ""
		P_Badge = ""

		C_Sez = 0

		N_transizione = 0
		Sede_Passaggio = 0

		Id_FiltraI = 0
		Id_FiltraV = 0
		Id_FiltraP = 0
		Id_FiltraC = 0
		Id_FiltraA = 0

		Id_conto = 0
		Id_Fornitore = 0
		Id_SedeAmm = 0


		P_BadgeOri = BadgeFind()
		If IsNt(P_Badge) = False And IsNt(P_BadgeOri) Then
			P_BadgeOri = P_Badge
		End If

		' A row with a negative or empty numerotransazione ends the handler, so every shortcut
		' below acts only on rows that carry a transaction number.
		If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value < 0 _
		Or IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value) Then
			Exit Sub
		End If


		Ripeti = True

		' Ctrl+N refuses when SaldoE is empty or when the row's IdValuta is 1001, checking the row
		' before any amounts are read.
		If eventArgs.KeyCode = 78 Then
			If IsNt(SaldoE.Text) Then
				MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")

				Exit Sub
			End If

			If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value = 1001 Then
				MsgBox(S_WarnNonConsentito() & vbCrLf & "In Euro !!!")

				Exit Sub
			End If

			On Error GoTo err_DataGridAICS_KeyUp
			V_DebitoE = 0
			V_CreditoE = 0

			If IsNt(SaldoE.Text) = False Then
				' The SaldoE text is converted to Decimal on assignment, using the current
				' culture's number format.
				V_CreditoE = SaldoE.Text
			End If
			If IsNt(V_CreditoE) Then
				MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")

				Exit Sub
			End If

			If IsNt(C_Valuta) Then
				MsgBox(S_WarnNonConsentito())

				DCValute.Focus()

				Exit Sub
			End If


			C_ContoDebitoDC = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdConto").Value

			C_progetto_DebitoDC = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idprogettorendiconto").Value


			' The request is refused only when both the account and the project are empty; a
			' missing one alone is caught by the ElseIf chain below.
			If IsNt(C_ContoDebitoDC) And IsNt(C_progetto_DebitoDC) Then
				MsgBox(S_WarnNonConsentito())

				Exit Sub
			End If

			' An account for which F_Economico returns True is refused before any row values are
			' copied.
			If F_Economico(C_ContoDebitoDC) Then
				MsgBox(S_WarnNonConsentito())

				Exit Sub
			End If


			C_ValutaDC = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value

			C_SedeCompetenzaDebitoDC = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdSedeCompetenza").Value


			C_SedeAmmDebitoDC = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdSedeAmm").Value

			C_ContattoDebitoDC = 0
			If IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdContatto").Value) = False Then
				C_ContattoDebitoDC = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdContatto").Value
			End If

			' Each refusal in this chain clears the debit-side ids, currency and badges it may
			' have filled, so a later shortcut does not inherit half-loaded values.
			If C_ValutaDC = 1001 Then
				MsgBox(S_WarnNonConsentito() & vbCrLf & "In Euro !!!")

				C_progetto_DebitoDC = 0
				C_SedeCompetenzaDebitoDC = 0
				C_SedeAmmDebitoDC = 0
				C_ContattoDebitoDC = 0
				C_ContoDebitoDC = 0

				C_ValutaDC = 0

				P_BadgeOri = ""
				P_Badge = ""

				Exit Sub
			ElseIf IsNt(V_CreditoE) Then
				MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")

				Exit Sub
			ElseIf IsNt(C_ContoDebitoDC) Then
				MsgBox(S_WarnNonConsentito())

				C_progetto_DebitoDC = 0
				C_SedeCompetenzaDebitoDC = 0
				C_SedeAmmDebitoDC = 0
				C_ContattoDebitoDC = 0
				C_ContoDebitoDC = 0

				C_ValutaDC = 0

				P_BadgeOri = ""
				P_Badge = ""

				Exit Sub
			ElseIf IsNt(C_ValutaDC) Then
				MsgBox(S_WarnNonConsentito())

				C_progetto_DebitoDC = 0
				C_SedeCompetenzaDebitoDC = 0
				C_SedeAmmDebitoDC = 0
				C_ContattoDebitoDC = 0
				C_ContoDebitoDC = 0

				C_ValutaDC = 0

				P_BadgeOri = ""
				P_Badge = ""

				Exit Sub
			ElseIf IsNt(C_progetto_DebitoDC) Then
				MsgBox(S_WarnNonConsentito())

				C_progetto_DebitoDC = 0
				C_SedeCompetenzaDebitoDC = 0
				C_SedeAmmDebitoDC = 0
				C_ContattoDebitoDC = 0
				C_ContoDebitoDC = 0

				C_ValutaDC = 0

				P_BadgeOri = ""
				P_Badge = ""

				Exit Sub
			ElseIf IsNt(C_SedeCompetenzaDebitoDC) Then
				MsgBox(S_WarnNonConsentito())

				C_progetto_DebitoDC = 0
				C_SedeCompetenzaDebitoDC = 0
				C_SedeAmmDebitoDC = 0
				C_ContattoDebitoDC = 0
				C_ContoDebitoDC = 0

				C_ValutaDC = 0

				P_BadgeOri = ""
				P_Badge = ""

				Exit Sub
			End If

			' The transaction date of the row is copied into I_DiffCambi after it is loaded.
			LoadForm("I_DiffCambi", True)
			I_DiffCambi.Iddate.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("dataTransazione").Value

			Ripeti = True

			' Either way V_Euro gets a value of zero or below. For example, SaldoE 80 gives -80
			' and SaldoE -80 also gives -80, while V_Valuta is always 0.
			If V_CreditoE < 0 Then
				I_DiffCambi.V_Euro.Text = V_CreditoE
				I_DiffCambi.V_Valuta.Text = 0
			Else
				I_DiffCambi.V_Euro.Text = V_CreditoE * -1
				I_DiffCambi.V_Valuta.Text = 0
			End If

			Me.Hide()

			Exit Sub
		End If

		' *** ctrl d ***
		On Error GoTo err_DataGridAICS_KeyUp
		' Ctrl+D deletes the row's transaction only when both AB_Cancella and AB_Progetta are
		' True.
		If eventArgs.KeyCode = 68 Then
			' cancella partita doppia *********************************
			Dim NumTr, NumSede, P_Progetto As Double
			Dim DataTra, DataRep As Date

			If AB_Cancella = False Then
				MsgBox(S_NonAutorizzato())

				Exit Sub
			End If

			If AB_Progetta = False Then
				MsgBox(S_NonAutorizzato())

				Exit Sub
			End If

			' A failing badge lookup is skipped. From the transaction checks until the deletion
			' call, a failing step ends the branch without deleting.
			On Error Resume Next
			If IsNt(C_Fornitore) = False Then
				C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
			End If

			On Error GoTo L1

			NumTr = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value
			NumSede = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

			' With an empty transaction number or seat, nothing is queried or deleted and the
			' branch just exits.
			If IsNt(NumTr) = False And IsNt(NumSede) = False Then
				TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from " & NomeContabilità & " "
				TblInput = TblInput & " where numerotransazione = " & NumTr
				TblInput = TblInput & " and idsede = " & NumSede

				' The record is looked up by transaction number and seat; when no record matches,
				' the VAT and date checks are skipped and the confirmation is still asked.
				rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
				If rrcd0.EOF = False Then
					If IsNt(rrcd0.Fields("SezIva").Value) = False Then C_Sez = rrcd0.Fields("SezIva").Value

					' A transaction with any SezIva value cannot be deleted here; the recordset is
					' closed before leaving so the next query can reopen rrcd0.
					If IsNt(C_Sez) = False Then
						MsgBox(S_NotDelVat(), vbCritical)

						rrcd0.Close()

						NumTr = 0
						NumSede = 0

						Exit Sub
					End If

					' A null date or project is skipped and left empty; ControllaDate judges it.
					On Error Resume Next
					DataTra = rrcd0.Fields("dataTransazione").Value
					DataRep = rrcd0.Fields("DataReport").Value
					P_Progetto = rrcd0.Fields("idprogettorendiconto").Value
					On Error GoTo L1

					' ControllaDate gets the transaction date, report date, project and seat; when
					' it returns False, the deletion is refused.
					If ControllaDate(DataTra, DataRep, P_Progetto, NumSede) = False Then
						MsgBox(S_WrongDate(), vbCritical)

						rrcd0.Close()

						NumTr = 0
						NumSede = 0

						Exit Sub
					End If
				End If
				rrcd0.Close()

				' Yes falls through to the deletion; No closes the recordsets through Close_rrcd
				' and leaves.
				Select Case MsgBox(S_Delete(), MsgBoxStyle.Question + MsgBoxStyle.YesNo)
					Case MsgBoxResult.Yes
					Case MsgBoxResult.No
						Close_rrcd()

						Exit Sub
				End Select

				' Error trapping returns to the handler before the deletion, replacing L1 used for
				' the checks.
				On Error GoTo err_DataGridAICS_KeyUp

				' CancellaPn receives the same transaction number and seat used in the checks, and
				' RidimensionaAICS then runs so the grid reflects the removal.
				CancellaPn(NumTr, NumSede)

				NumTr = 0
				NumSede = 0
				C_Sez = 0
				P_Progetto = 0

				RidimensionaAICS
			End If
			Exit Sub
		End If

		' *** ctrl g ***
		If eventArgs.KeyCode = 71 Then
			' Ctrl+G takes the four row amounts, keeping only non-zero cells, so an empty or zero
			' cell leaves its variable at 0.
			P_Debito = 0
			AccountV = 0
			P_Credito = 0
			AccountE = 0

			' using Euro *********************************************
			If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importodepositi").Value <> 0 Then
				P_Debito = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importodepositi").Value
			End If
			If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importoprelievi").Value <> 0 Then
				AccountV = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importoprelievi").Value
			End If
			If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("eurodepositi").Value <> 0 Then
				P_Credito = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("eurodepositi").Value
			End If
			If DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("europrelievi").Value <> 0 Then
				AccountE = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("europrelievi").Value
			End If

			C_Conto_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idconto").Value

			C_Fornitore_2 = 0
			If IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value) = False Then
				C_Fornitore_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value
			End If

			C_Progetto_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idprogettorendiconto").Value

			C_SedeCompetenza = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsedecompetenza").Value
			Id_SedeAmm = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsedeamm").Value

			' Only project ids above 10000001 replace the row's competence seat with the one
			' Sede_progetto returns for the project.
			If IsNt(C_Progetto_2) = False And C_Progetto_2 > 10000001 Then
				C_SedeCompetenza = Sede_progetto(C_Progetto_2)
			End If

			Ripeti = True
			Id_Valuta = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value

			N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

			' A positive europrelievi amount chooses S_Partita_doppia_aa with the withdrawal
			' amounts. Otherwise S_Partita_doppia_dd gets the deposits. For example, europrelievi
			' 50 opens aa with 50,00 in accountE.
			If AccountE > 0 Then
				LoadForm("S_Partita_doppia_aa", True)
				S_Partita_doppia_aa.account.Text = FormatNumber(AccountV, 2)
				S_Partita_doppia_aa.accountE.Text = FormatNumber(AccountE, 2)
				Me.Hide()
				Exit Sub
			Else
				LoadForm("S_Partita_doppia_dd", True)
				Id_Valuta = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value

				S_Partita_doppia_dd.account.Text = FormatNumber(P_Debito, 2)
				S_Partita_doppia_dd.accountE.Text = FormatNumber(P_Credito, 2)
				Me.Hide()
				Exit Sub
			End If
		End If
		' *** ctrl h  ***
		If eventArgs.KeyCode = 72 Then
			' using Euro *********************************************
			C_Conto_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idconto").Value

			C_Fornitore_2 = 0
			If IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value) = False Then
				C_Fornitore_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value
			End If

			' Ctrl+H needs either an account or a contact on the row.
			If IsNt(C_Conto_2) And IsNt(C_Fornitore_2) Then
				MsgBox(S_WarnNonConsentito())

				Exit Sub
			End If

			C_Progetto_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idprogettorendiconto").Value

			C_SedeCompetenza = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsedecompetenza").Value
			Id_SedeAmm = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsedeamm").Value

			If IsNt(C_Progetto_2) = False And C_Progetto_2 > 10000001 Then
				C_SedeCompetenza = Sede_progetto(C_Progetto_2)
			End If

			' Empty balance boxes are set to "0,00" so the numeric comparisons below have text to
			' convert.
			If IsNt(SaldoE.Text) Then
				SaldoE.Text = "0,00"
			End If
			If IsNt(SaldoV.Text) Then
				SaldoV.Text = "0,00"
			End If

			P_Debito = 0
			AccountV = 0
			P_Credito = 0
			AccountE = 0

			' Adding 0 makes VB convert the text to a number before comparing. A negative balance
			' becomes a positive amount on the AccountE/AccountV side, and a positive one goes to
			' P_Credito/P_Debito. For example, SaldoE -150,00 gives AccountE 150 and P_Credito 0.
			If SaldoE.Text + 0 < 0 Then
				AccountE = SaldoE.Text * -1
			End If

			If SaldoE.Text + 0 > 0 Then
				P_Credito = SaldoE.Text
			End If

			If SaldoV.Text + 0 < 0 Then
				AccountV = SaldoV.Text * -1
			End If

			If SaldoV.Text + 0 > 0 Then
				P_Debito = SaldoV.Text
			End If
			Ripeti = True
			Id_Valuta = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value
			N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value

			Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

			' Any negative balance opens S_Partita_doppia_aa; otherwise S_Partita_doppia_dd gets
			' the positive balances, both formatted to two decimals.
			If AccountE > 0 Or AccountV > 0 Then
				LoadForm("S_Partita_doppia_aa", True)
				S_Partita_doppia_aa.account.Text = FormatNumber(AccountV, 2)
				S_Partita_doppia_aa.accountE.Text = FormatNumber(AccountE, 2)
				Me.Hide()
				Exit Sub
			Else
				LoadForm("S_Partita_doppia_dd", True)
				S_Partita_doppia_dd.account.Text = FormatNumber(P_Debito, 2)
				S_Partita_doppia_dd.accountE.Text = FormatNumber(P_Credito, 2)
				Me.Hide()
				Exit Sub
			End If
		End If


		' *** ctrl i ***
		If eventArgs.KeyCode = 73 Then
			' using Euro *********************************************
			P_Debito = 0
			AccountV = 0
			P_Debito = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importodepositi").Value
			AccountV = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importoprelievi").Value
			P_Credito = 0
			AccountE = 0
			P_Credito = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("eurodepositi").Value
			AccountE = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("europrelievi").Value


			C_Conto_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idconto").Value

			C_Fornitore_2 = 0
			If IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value) = False Then
				C_Fornitore_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value
			End If

			If IsNt(C_Conto_2) And IsNt(C_Fornitore_2) Then
				MsgBox(S_WarnNonConsentito())

				Exit Sub
			End If

			C_Progetto_2 = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idprogettorendiconto").Value

			C_SedeCompetenza = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsedecompetenza").Value
			Id_SedeAmm = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsedeamm").Value


			If IsNt(C_Progetto_2) = False And C_Progetto_2 > 10000001 Then
				C_SedeCompetenza = Sede_progetto(C_Progetto_2)
			End If
			Ripeti = True
			' When there is any withdrawal amount, S_Partita_doppia_dd is filled with the
			' withdrawals. Otherwise the branch falls through to S_Partita_doppia_aa with the
			' deposits. Both get the row date as transaction and report date.
			If AccountV > 0 Or AccountE > 0 Then
				N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value

				Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

				LoadForm("S_Partita_doppia_dd", True)
				Id_Valuta = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value

				S_Partita_doppia_dd.Data.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("dataTransazione").Value
				S_Partita_doppia_dd.Data_report.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("dataTransazione").Value
				S_Partita_doppia_dd.Description.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("Description").Value
				S_Partita_doppia_dd.account.Text = FormatNumber(AccountV, 2)
				S_Partita_doppia_dd.accountE.Text = FormatNumber(AccountE, 2)
				Me.Hide()
				Exit Sub
			End If

			N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value

			Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

			LoadForm("S_Partita_doppia_aa", True)

			S_Partita_doppia_aa.Data.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("dataTransazione").Value
			S_Partita_doppia_aa.Data_report.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("dataTransazione").Value
			S_Partita_doppia_aa.Description.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("Description").Value
			S_Partita_doppia_aa.account.Text = FormatNumber(P_Debito, 2)
			S_Partita_doppia_aa.accountE.Text = FormatNumber(P_Credito, 2)
			Me.Hide()

			Exit Sub
		End If

		' *** ctrl j ***
		If eventArgs.KeyCode = 74 Then
			' using Euro *********************************************
			On Error GoTo err_DataGridAICS_KeyUp
			Id_conto = 0
			' Trim turns the account cell into text before it is stored in Id_conto.
			Id_conto = Trim(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdConto").Value)
			Id_Fornitore = 0
			If IsNt(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value) = False Then
				Id_Fornitore = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value
			End If

			If IsNt(Id_conto) And IsNt(Id_Fornitore) Then
				MsgBox(S_WarnNonConsentito())

				Exit Sub
			End If

			C_SedeCompetenza = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdSedeCompetenza").Value
			Id_Valuta = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdValuta").Value
			Id_Progetto = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idprogettorendiconto").Value
			Id_SedeAmm = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdSedeAmm").Value
			If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then

				C_SedeCompetenza = Sede_progetto(Id_Progetto)
			End If

			P_Debito = 0
			AccountV = 0
			P_Credito = 0
			AccountE = 0

			P_Debito = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importodepositi").Value
			AccountV = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("importoprelievi").Value
			P_Credito = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("eurodepositi").Value
			AccountE = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("europrelievi").Value

			N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value


			Ripeti = True

			LoadForm("I_Giroconto", True)

			I_GiroConto.Check3.Checked = True

			I_GiroConto.Iddate.Text = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("dataTransazione").Value
			' The giroconto amounts are withdrawals minus deposits. For example, europrelievi 200
			' and eurodepositi 50 give V_Euro 150, and importoprelievi 300 with importodepositi 0
			' give V_Valuta 300.
			P_Credito = AccountE - P_Credito
			P_Debito = AccountV - P_Debito

			I_GiroConto.V_Euro.Text = P_Credito
			I_GiroConto.V_Valuta.Text = P_Debito

			Me.Hide()

			' For a row whose IdValuta is 1001, V_Valuta is overwritten with the euro difference,
			' so both boxes show the same figure.
			If Id_Valuta = 1001 Then
				I_GiroConto.V_Valuta.Text = P_Credito
			End If


			Me.Hide()

			Exit Sub
		End If

		' *** ctrl e ***
		If eventArgs.KeyCode = 69 Then
			' In Ctrl+E, any failing step is skipped, so a missing cell leaves the previous value
			' in place.
			On Error Resume Next

			If IsNt(DataGridAICS.Rows.Count) Then Exit Sub
			On Error Resume Next
			PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
			PosDgvAICS = 0
			PosDgvAICS = DataGridAICS.CurrentRow.Index
			Id_Transazione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idtransazione").Value
			' A row without idtransazione cannot be split, so the branch ends before the Ripartita
			' variables are set.
			If IsNt(Id_Transazione) Then
				Exit Sub
			End If

			N_transizioneRipartita = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_PassaggioRipartita = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

			LoadForm("M_Partitadoppia_RipartisciPatr", True)
			Me.Hide()
			Exit Sub
		End If

		If eventArgs.KeyCode = 75 Then


		End If

		' *** ctrl l  ***
		If eventArgs.KeyCode = 76 Then
			' Ctrl+L needs grid rows and a SaldoE value.
			If IsNt(DataGridAICS.Rows.Count) Then
				Exit Sub
			ElseIf IsNt(SaldoE.Text) Then
				Exit Sub
			End If

			On Error GoTo err_DataGridAICS_KeyUp
			PosStartAICS = DataGridAICS.FirstDisplayedScrollingRowIndex
			PosDgvAICS = 0
			PosDgvAICS = DataGridAICS.CurrentRow.Index

			'Controllo su id conto e Fornitore
			Id_conto = Trim(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdConto").Value)
			Id_Fornitore = Trim(DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdContatto").Value)
			If IsNt(Id_conto) And IsNt(Id_Fornitore) Then
				MsgBox(S_WarnNonConsentito())

				Exit Sub
			End If

			'Ricerca valuta forse superflua

			If IsNt(C_Valuta) Then
				' With no currency selected, only an account for which F_Economico returns True
				' may go on; any other account gets a warning and focus moves to DCValute.
				If F_Economico(Id_conto) = False Then
					MsgBox(S_MancaValuta())

					DCValute.Focus()
					Exit Sub
				End If
			End If

			' ************** Save Variabili ******************
			On Error Resume Next
			C_SedeCompetenza = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdSedeCompetenza").Value
			Id_Progetto = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idprogettorendiconto").Value
			Id_SedeAmm = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("IdSedeAmm").Value

			If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then
				C_SedeCompetenza = Sede_progetto(Id_Progetto)
			End If

			V_Debito = SaldoV.Text
			V_Credito = SaldoE.Text

			' Both balances are sign-flipped for the transfer. For example, SaldoV 120 and SaldoE
			' -40 give V_Valuta -120 and V_Euro 40.
			V_Debito = V_Debito * -1
			V_Credito = V_Credito * -1
			If IsNt(P_Badge) = False And IsNt(P_BadgeOri) Then
				P_BadgeOri = P_Badge
			End If

			I_GiroConto.Iddate.Text = DataFine.Text

			Id_Valuta = C_Valuta

			' With no currency chosen, the description for id 1001 is shown; otherwise the
			' selected currency's description is shown.
			If IsNt(Id_Valuta) Then
				I_GiroConto.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", 1001)
			Else
				I_GiroConto.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", Id_Valuta)
			End If

			Ripeti = True
			LoadForm("I_Giroconto", True)

			I_GiroConto.Check3.Checked = True
			' *** lasciato in partita e in partita lasciato ***
			I_GiroConto.V_Euro.Text = V_Credito
			I_GiroConto.V_Valuta.Text = V_Debito
			Me.Hide()

			Exit Sub
		End If


		' *** ctrl m ***
		If eventArgs.KeyCode = 77 Then
			' Id_Fornitore and Id_conto were set to 0 earlier in this handler; when IsNt holds for
			' both, they are taken from the current row.
			If IsNt(Id_Fornitore) And IsNt(Id_conto) Then
				Id_Fornitore = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value
				Id_conto = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idconto").Value
			End If
			If IsNt(C_Progetto) = False Then
				Id_FiltraP = C_Progetto
			End If


			If IsNt(C_SedeComp) = False Then
				Id_FiltraC = C_SedeComp
			End If
			If IsNt(C_SedeAmm) = False Then
				Id_FiltraA = C_SedeAmm
			End If

			If IsNt(C_Valuta) = False Then
				Id_Valuta = C_Valuta
			End If
			Ripeti = True

			' movimenti_conto_1 opens only when a contact or an account is known; otherwise the
			' form stays visible with a notice.
			If IsNt(Id_Fornitore) = False Or IsNt(Id_conto) = False Then

				LoadForm("movimenti_conto_1", True)
				Me.Hide()
			Else
				MsgBox("Nothing to do!")
			End If

			Exit Sub
		End If

		' *** ctrl o ***
		If eventArgs.KeyCode = 79 Then
			Ripeti = True

			' The filter text joins F_Filtra and F_FiltraDate after a leading line break, and
			' MovimentiContoDR opens only when IsNt is False for the result.
			Str_Filtri = F_Filtra()

			Str_Filtri = vbCrLf & Str_Filtri & F_FiltraDate()

			If IsNt(Str_Filtri) = False Then
				LoadForm("MovimentiContoDR", True)
				Me.Hide()
			Else
				MsgBox("Nothing to do!")
			End If

			Exit Sub
		End If

		' *** ctrl b  *****************************************
		If eventArgs.KeyCode = 66 Then
			If IsNt(Id_Fornitore) And IsNt(Id_conto) Then
				Id_Fornitore = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idcontatto").Value
				Id_conto = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idconto").Value
			End If
			Dim esito As Boolean
			' F_UsaBadge decides whether Ctrl+B may go on; on False, both ids are cleared so the
			' next shortcut starts without them.
			esito = F_UsaBadge(Id_conto)

			If esito = False Then
				Id_Fornitore = 0
				Id_conto = 0
				Exit Sub
			End If

			If IsNt(C_Progetto) = False Then
				' The project condition is appended to the shared sql text, not to a fresh string,
				' so it extends whatever that variable already holds.
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "( idprogettorendiconto = "
				sql = sql & C_Progetto
				sql = sql & vbCrLf & " ) "
			End If


			'****************************** La sede di conto mi serve sempre *********************
			If IsNt(C_Sede) = False Then
				' Each non-empty filter on this form is copied into the matching Id_Filtra
				' variable, which was cleared at the start of the handler.
				Id_FiltraI = C_Sede
			End If
			' ********************************************
			If IsNt(C_Valuta) = False Then
				Id_FiltraV = C_Valuta
			End If

			If IsNt(C_Progetto) = False Then
				Id_FiltraP = C_Progetto
			End If
			If IsNt(C_SedeComp) = False Then
				Id_FiltraC = C_SedeComp
			End If
			If IsNt(C_SedeAmm) = False Then
				Id_FiltraA = C_SedeAmm
			End If

			Ripeti = True
			' *******************
			LoadForm("movimenti_conto_1B", True)

			If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
			ElseIf IsNt(DataFine.Text) = False Then
			End If
			Me.Hide()

			Exit Sub
		End If

		' *** ctrl p  ***
		If eventArgs.KeyCode = 80 Then
			' The row's transaction number and seat are stored first, so StampaCover can read
			' them.
			N_transizione = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_Passaggio = DataGridAICS.Rows(DataGridAICS.CurrentRow.Index).Cells("idsede").Value

			StampaCover

			Exit Sub
		End If

		' *** ctrl q ***
		If eventArgs.KeyCode = 81 Then


			Exit Sub
		End If

		' *** ctrl x  ***
		If eventArgs.KeyCode = 88 Then

			' Ctrl+X asks for confirmation before clearing spunta on every row shown.
			Select Case MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo)
				Case MsgBoxResult.Yes
				Case MsgBoxResult.No
					Exit Sub
			End Select

			Me.DataGridAICS.Rows(0).Selected = True
			C_rig = 0

			' The loop issues one UPDATE per grid row, keyed by the idtransazione in cell 0; with
			' an empty grid the body never runs.
			Do Until C_rig = Me.DataGridAICS.Rows.Count

				' *** Aggiorno la spunta su sql ***
				sql = "update " & NomeContabilità & "  set spunta=0 where  idtransazione=" & DataGridAICS.Rows(C_rig).Cells(0).Value

				EseguiSqlComm(sql)


				C_rig = C_rig + 1
			Loop

			' The grid is rebuilt after the updates so the cleared flags appear.
			Close_rrcd()
			RidimensionaAICS


			Exit Sub
		End If


		' *** ctrl z  ***
		If eventArgs.KeyCode = 90 Then

			' Ctrl+Z mirrors Ctrl+X but sets Spunta to 1 on every listed row.
			Select Case MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question + MsgBoxStyle.YesNo)
				Case MsgBoxResult.Yes
				Case MsgBoxResult.No
					Exit Sub
			End Select

			Me.DataGridAICS.Rows(0).Selected = True
			C_rig = 0

			Do Until C_rig = Me.DataGridAICS.Rows.Count

				' *** Va davanti al colore della spunta *********
				DataGridAICS.Rows(C_rig).Selected = True
				' **************************************

				' *** Aggiorno la spunta su sql ***
				sql = "update " & NomeContabilità & "  set Spunta=1 where  idtransazione=" & DataGridAICS.Rows(C_rig).Cells(0).Value

				EseguiSqlComm(sql)

				' *** Riporto al colore in line
				DataGridAICS.Rows(C_rig).Selected = True
				C_rig = C_rig + 1
			Loop

			Close_rrcd()
			RidimensionaAICS

			Exit Sub
		End If


		Exit Sub

' Resume Next returns to the statement after the one that failed, so a shortcut keeps going past a
' failing step.
err_DataGridAICS_KeyUp:
		Resume Next
' L1 is reached only from the deletion checks. After the message it closes rrcd0 if still open,
' then falls to End Sub.
L1:
		' A failed check before a deletion ends the handler without deleting.
		MsgBox(Err.Description, vbCritical)
		If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()
	End Sub

#End Region
End Class
