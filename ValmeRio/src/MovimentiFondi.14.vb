' Handles keyboard and mouse input on the DataGridCBL grid of the funds-movement form and
' recomputes the balance labels. KeyUp checks modifier and key and, through a chain of early
' exits, either resizes rows, shows the shortcut help, writes the Spunta flag for all rows,
' switches the Spuntati filter or deletes one transaction. A click on a spunta cell writes that
' row's flag. Each path that changes data or the filter then calls RidimensionaCBL.
' Calcola_totaliCBL sums one of four grids, chosen by the CheckCBL71–73 and CheckBL74 boxes. The
' handlers share PosStart1 and PosDgv1, the C_rig row counter and the sql string.
Imports ADODB

Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

	Private Sub DataGridCBL_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGridCBL.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Integer division by &H10000 drops the key code and moves the modifier bits down: Shift
		' becomes 1, Control 2 and Alt 4. For example, Ctrl+Z gives Shift = 2, so the later tests
		' (Shift And 2) = 2 mean that Control is held.
		Dim Shift As Short = eventArgs.KeyData \ &H10000

		' With Resume Next, a failing statement is skipped and execution goes on. One case is
		' reading CurrentRow.Index when no row is current.
		On Error Resume Next
		' Se DataGrid non è istanziata, esci
		If DataGridCBL Is Nothing Then Exit Sub
		PosStart1 = DataGridCBL.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGridCBL.CurrentRow.Index
		' F12 sets both the template and every existing row to 19 pixels, so rows added later get
		' the same height.
		If KeyCode = Keys.F12 Then
			DataGridCBL.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGridCBL.Rows
				r.Height = 19
			Next
		Else
			On Error Resume Next
			' Se DataGrid non è istanziata, esci
			If IsNt(DataGridCBL.Rows.Count) Then Exit Sub
			PosStart1 = DataGridCBL.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGridCBL.CurrentRow.Index
			'if not date are changed , so no rel must to open
			If CheckCBL49.CheckState = 1 Or CheckCBL50.CheckState = 1 Or CheckCBL51.CheckState = 1 Then Exit Sub

			' And binds tighter than Or, so this is (Ctrl and key 219) or F3 on its own, with or
			' without modifiers.
			If (Shift And 2) = 2 And KeyCode = 219 Or KeyCode = Keys.F3 Then
				MsgBox(S_Info_DblClick() & vbCrLf &
					S_InfoCtrlA_Checked() & vbCrLf &
					S_InfoCtrlB_UnChecked() & vbCrLf &
					S_InfoCtrlE_All() & vbCrLf &
					S_InfoCtrlD_Delete() & vbCrLf &
					S_InfoCtrlZ_FlagtAll() & vbCrLf &
					S_InfoCtrlX_UnFlagAll())
				Exit Sub
			End If

			'if not date are changed , so no rel must to open
			If CheckCBL71.CheckState = 1 Then Exit Sub
			' While any of these filter boxes is ticked, none of the shortcuts below runs.
			If CheckCBL72.CheckState = 1 Then Exit Sub
			If CheckCBL73.CheckState = 1 Then Exit Sub
			If CheckBL74.CheckState = 1 Then Exit Sub
			If (Shift And 2) = 2 And KeyCode = Keys.Z Then
				If MsgBox(S_Ask_FlagAll(), vbYesNo Or vbQuestion) = vbNo Then Exit Sub
				DataGridCBL.Rows(0).Selected = True
				C_rig = 0
				' Sends one UPDATE per grid row, keyed by idtransazione, for indices 0 to
				' Rows.Count-1. On an empty grid the loop body never runs, and the error from
				' Rows(0) above is skipped under Resume Next.
				Do Until C_rig = DataGridCBL.Rows.Count
					sql = "update partitadoppia set Spunta=1 WHERE  idtransazione=" & DataGridCBL.Rows(C_rig).Cells("idtransazione").Value
					EseguiSqlComm(sql)
					C_rig = C_rig + 1
				Loop
				On Error Resume Next
				RidimensionaCBL()
			End If
			If (Shift And 2) = 2 And KeyCode = Keys.X Then
				If MsgBox(S_Ask_UnFlagtAll(), vbYesNo Or vbQuestion) = vbNo Then Exit Sub
				C_rig = 0
				Do Until C_rig = DataGridCBL.Rows.Count
					DataGridCBL.Rows(C_rig).Selected = True
					sql = "update partitadoppia set spunta=0 WHERE  idtransazione=" & DataGridCBL.Rows(C_rig).Cells("idtransazione").Value
					EseguiSqlComm(sql)
					C_rig = C_rig + 1
				Loop
				On Error Resume Next
				RidimensionaCBL()
			End If

			'ctrl+A
			If (Shift And 2) = 2 And KeyCode = Keys.A Then
				' Ctrl+A and Ctrl+B set Spuntati before RidimensionaCBL and then recompute totals.
				' Ctrl+E also sets Spuntati to False but skips the totals.
				Spuntati = True
				RidimensionaCBL()
				Calcola_totaliCBL()
			Else
				'ctrl+B
				If (Shift And 2) = 2 And KeyCode = Keys.B Then
					Spuntati = False
					RidimensionaCBL()
					Calcola_totaliCBL()
				Else
					'ctrl+E
					If (Shift And 2) = 2 And KeyCode = Keys.E Then
						Spuntati = False
						RidimensionaCBL()
					Else


						' From here C_rig is the current row, and the delete path reads its
						' numerotransazione and idsede.
						C_rig = DataGridCBL.CurrentRow.Index

						'ctrl+D
						If (Shift And 2) = 2 And KeyCode = Keys.D Then
							If AB_Cancella = False Then
								MsgBox(S_NonAutorizzato())
								Exit Sub
							End If

							' A delete goes ahead only when the row has both numerotransazione and
							' idsede, because the query and CancellaPn both use that pair.
							If Not IsNt(DataGridCBL.Rows(C_rig).Cells("numerotransazione").Value) And Not IsNt(DataGridCBL.Rows(C_rig).Cells("idsede").Value) Then

								If AB_Cancella = False Then
									MsgBox(S_NonAutorizzato())
									Exit Sub
								End If

								TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from partitadoppia"
								TblInput = TblInput & " WHERE NumeroTransazione = " & DataGridCBL.Rows(C_rig).Cells("numerotransazione").Value
								TblInput = TblInput & " and idsede = " & DataGridCBL.Rows(C_rig).Cells("idsede").Value


								' Only the first matching record is checked. If its SezIva is
								' non-null, the delete is refused. Otherwise its transaction date,
								' report date and idprogettorendiconto must pass ControllaDate. If
								' no record matches, both checks are skipped and the confirm
								' prompt still appears.
								rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

								Dim DataMinima As Date

								Dim DataContabile As Date
								Dim Datacooperazione As Double


								If rrcd0.EOF = False Then


									If Not IsNt(rrcd0.Fields("SezIva").Value) Then
										MsgBox(S_NotDelVat(), MsgBoxStyle.Critical)
										rrcd0.Close()
										Exit Sub
									End If

									DataMinima = rrcd0.Fields("dataTransazione").Value
									DataContabile = rrcd0.Fields("DataReport").Value
									Datacooperazione = rrcd0.Fields("idprogettorendiconto").Value

									If Not ControllaDate(DataMinima, DataContabile, Datacooperazione, DataGridCBL.Rows(C_rig).Cells("idsede").Value) Then
										MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
										rrcd0.Close()
										Exit Sub
									End If

								End If
								rrcd0.Close()


								' When the user declines, Close_rrcd runs before leaving.
								If MsgBox(S_Delete(), vbYesNo Or vbQuestion) = vbNo Then
									Close_rrcd()
									Exit Sub
								End If

								On Error Resume Next

								' Both keys are converted with CDbl. Under Resume Next, a failure
								' here still lets RidimensionaCBL run.
								CancellaPn(CDbl(DataGridCBL.Rows(C_rig).Cells("numerotransazione").Value), CDbl(DataGridCBL.Rows(C_rig).Cells("idsede").Value))
								RidimensionaCBL()
							End If
						End If
					End If
				End If
			End If
		End If
	End Sub
	Private Sub DataGridCBL_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCBL.CellMouseClick

        On Error Resume Next
        ' Se DataGrid non è istanziata, esci
        If DataGridCBL Is Nothing Then Exit Sub
		' Se DataGrid non è istanziata, esci
		If IsNt(DataGridCBL.Rows.Count) Then Exit Sub
		' Only clicks on the spunta column are acted on.
		Dim nomecolonna As String = DataGridCBL.Columns(e.ColumnIndex).Name
		If LCase(nomecolonna) = "spunta" Then
			Dim Aperto As Integer
			' The flag value returned by ControllaCheckCell for the clicked column is what gets
			' written to Spunta.
			Aperto = ControllaCheckCell(DataGridCBL, e.ColumnIndex)
			' These checks use CurrentRow, not e.RowIndex. Rows whose numerotransazione is
			' negative or missing are never written.
			If DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("numerotransazione").Value < 0 Or IsNt(DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("numerotransazione").Value) Then
				Exit Sub

			End If
			PosStart1 = DataGridCBL.FirstDisplayedScrollingRowIndex
			PosDgv1 = DataGridCBL.CurrentRow.Index

			sql = "update partitadoppia set Spunta=" & Aperto
			sql = sql & vbCrLf & " where  idtransazione=" & DataGridCBL.Rows(DataGridCBL.CurrentRow.Index).Cells("idtransazione").Value

			EseguiSqlComm(sql)
			RidimensionaCBL()

		End If


	End Sub

	''' <summary>
	''' Picks the source by checkbox. With none ticked it uses DataGridCBL with separate received
	''' and paid columns; CheckCBL71 uses DataGridCBL2, CheckCBL72 uses DataGridCBL3, and CheckCBL73
	''' or CheckBL74 uses DataGridCBL4. Each branch first asks for confirmation, with No as the
	''' default button.
	''' </summary>
	Private Sub Calcola_totaliCBL()
		On Error Resume Next

		If CheckBL74.CheckState = 0 And CheckCBL71.CheckState = 0 And CheckCBL72.CheckState = 0 And CheckCBL73.CheckState = 0 Then

			If MsgBox(S_AskBalances(), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				Ricevuto_Report = 0
				Pagato_Report = 0

				Ricevuto_euro = 0
				Pagato_euro = 0

				Ricevuto_locale = 0
				Pagato_locale = 0

				Saldo_euro = 0
				Saldo_locale = 0


				' Example: two rows with Darerendiconto/AvereRendiconto of 100/30 and 50/0 give
				' Ricevuto_Report 150 and Pagato_Report 30. Saldo_Report is then 120, shown with
				' two decimals. A cell that cannot be added raises an error, and under Resume Next
				' that row's amount is left out.
				C_rig = 0
				Do Until C_rig = DataGridCBL.Rows.Count

					Ricevuto_Report = Ricevuto_Report + DataGridCBL.Rows(C_rig).Cells("Darerendiconto").Value
					Pagato_Report = Pagato_Report + DataGridCBL.Rows(C_rig).Cells("AvereRendiconto").Value
					Ricevuto_euro += DataGridCBL.Rows(C_rig).Cells("eurodepositi").Value
					Pagato_euro += DataGridCBL.Rows(C_rig).Cells("europrelievi").Value
					Ricevuto_locale += DataGridCBL.Rows(C_rig).Cells("importodepositi").Value
					Pagato_locale += DataGridCBL.Rows(C_rig).Cells("importoprelievi").Value
					C_rig = C_rig + 1
				Loop

				' Saldo_Report is not zeroed with the others, but it is overwritten here, so no
				' earlier value carries over.
				Saldo_Report = Ricevuto_Report - Pagato_Report
				Saldo_euro = Ricevuto_euro - Pagato_euro
				Saldo_locale = Ricevuto_locale - Pagato_locale


				S_Report.Text = FormatNumber(Saldo_Report, 2)
				s_euro.Text = FormatNumber(Saldo_euro, 2)


				s_locale.Text = FormatNumber(Saldo_locale, 2)

			End If
		Else

			If CheckCBL71.CheckState = 1 Then
				If MsgBox(S_AskBalances(), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
					Ricevuto_Report = 0
					Pagato_Report = 0

					Ricevuto_euro = 0
					Pagato_euro = 0

					Ricevuto_locale = 0
					Pagato_locale = 0
					Saldo_euro = 0
					Saldo_locale = 0

					C_rig = 0
					' The filtered grids have a single signed column per currency, and the Pagato
					' values are held at 0. Each balance therefore equals the column sum: Report
					' values 40 and -15 give 25.
					Do Until C_rig = DataGridCBL2.Rows.Count

						'cella
						Ricevuto_Report = Ricevuto_Report + DataGridCBL2.Rows(C_rig).Cells("Report").Value
						Pagato_Report = 0

						Ricevuto_euro = Ricevuto_euro + DataGridCBL2.Rows(C_rig).Cells("Euro").Value
						Pagato_euro = 0

						'cella
						Ricevuto_locale = Ricevuto_locale + DataGridCBL2.Rows(C_rig).Cells("Valuta").Value
						Pagato_locale = 0

						C_rig = C_rig + 1
					Loop
					Saldo_Report = Ricevuto_Report - Pagato_Report
					Saldo_euro = Ricevuto_euro - Pagato_euro
					Saldo_locale = Ricevuto_locale - Pagato_locale
					S_Report.Text = FormatNumber(Saldo_Report, 2)
					s_euro.Text = FormatNumber(Saldo_euro, 2)
					s_locale.Text = FormatNumber(Saldo_locale, 2)

				End If
			Else

				If CheckCBL72.CheckState = 1 Then
					If MsgBox(S_AskBalances(), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
						Ricevuto_Report = 0
						Pagato_Report = 0

						Ricevuto_euro = 0
						Pagato_euro = 0

						Ricevuto_locale = 0
						Pagato_locale = 0

						Saldo_euro = 0
						Saldo_locale = 0

						C_rig = 0
						Do Until C_rig = DataGridCBL3.Rows.Count

							'cella
							Ricevuto_Report = Ricevuto_Report + DataGridCBL3.Rows(C_rig).Cells("Report").Value
							Pagato_Report = 0

							Ricevuto_euro = Ricevuto_euro + DataGridCBL3.Rows(C_rig).Cells("Euro").Value
							Pagato_euro = 0

							'cella
							Ricevuto_locale = Ricevuto_locale + DataGridCBL3.Rows(C_rig).Cells("Valuta").Value
							Pagato_locale = 0

							C_rig = C_rig + 1
						Loop

						Saldo_Report = Ricevuto_Report - Pagato_Report
						Saldo_euro = Ricevuto_euro - Pagato_euro
						Saldo_locale = Ricevuto_locale - Pagato_locale
						S_Report.Text = FormatNumber(Saldo_Report, 2)
						s_euro.Text = FormatNumber(Saldo_euro, 2)
						s_locale.Text = FormatNumber(Saldo_locale, 2)
					End If
				Else


					If CheckCBL73.CheckState = 1 Or CheckBL74.CheckState = 1 Then

						If MsgBox(S_AskBalances(), MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
							Ricevuto_Report = 0
							Pagato_Report = 0

							Ricevuto_euro = 0
							Pagato_euro = 0

							Ricevuto_locale = 0
							Pagato_locale = 0

							Saldo_euro = 0
							Saldo_locale = 0

							C_rig = 0
							Do Until C_rig = DataGridCBL4.Rows.Count

								'cella
								Ricevuto_Report = Ricevuto_Report + DataGridCBL4.Rows(C_rig).Cells("Report").Value
								Pagato_Report = 0

								Ricevuto_euro = Ricevuto_euro + DataGridCBL4.Rows(C_rig).Cells("Euro").Value
								Pagato_euro = 0

								'cella
								Ricevuto_locale = Ricevuto_locale + DataGridCBL4.Rows(C_rig).Cells("Valuta").Value
								Pagato_locale = 0

								C_rig = C_rig + 1
							Loop


							Saldo_Report = Ricevuto_Report - Pagato_Report
							Saldo_euro = Ricevuto_euro - Pagato_euro
							Saldo_locale = Ricevuto_locale - Pagato_locale
							S_Report.Text = FormatNumber(Saldo_Report, 2)
							s_euro.Text = FormatNumber(Saldo_euro, 2)
							s_locale.Text = FormatNumber(Saldo_locale, 2)
						End If
					End If
				End If
			End If

		End If
		' Runs on every path, including a declined prompt or no box matching.
		Close_rrcd()
	End Sub


End Class
