' Turns the selected double-entry row of DataGrid2 into a matching follow-up entry. The row's
' account and counterpart account are compared with a set of special transfer, send, income and
' donor accounts in a fixed order, and the first match decides the outcome. Transfer and
' local-donor matches copy the row's project, site, currency and, in some branches, account and
' contact into shared variables. They then open a dedicated form filled with the row's date,
' description and amounts, and hide this form. Send, income and donor matches only show a warning,
' and a row matching none of them clears this form's entry area and calls Visualizza.
Partial Friend Class I_partita_doppiaAmantiXls
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs on Command6. Each statement is under On Error Resume Next, so a failing cell read or
	''' conversion skips only that statement and execution continues. A variable whose assignment
	''' failed keeps the value it held before.
	''' </summary>
	Private Sub Command6_Click(eventSender As Object, eventArgs As EventArgs) Handles Command6.Click
		On Error Resume Next
		
		' Leaves at once when IsNothing.IsNt accepts the grid's row count, before any position is
		' stored.
		If IsNothing.IsNt(DataGrid2.Rows.Count) Then
			Exit Sub
		End If
		On Error Resume Next
		' Stores the first visible row index in PosStart1 and the current row index in PosDgv1 and
		' pos. The cells read below come from row C_rig, not from these indexes.
		PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
		' PosDgv1 is zeroed first so that, if no row is current and the next line fails, it holds
		' 0 rather than an earlier index; pos has no such reset.
		PosDgv1 = 0
		PosDgv1 = DataGrid2.CurrentRow.Index
		pos = DataGrid2.CurrentRow.Index
		' The row must exist and hold its account and amount cells before any test below runs.
		' RigaValida stays False if reading the row fails.
		Dim RigaValida As Boolean = False
		' Testing all four amount cells with IsNumeric lets the late-bound subtractions below work
		' on numbers. An empty account cell or a non-numeric amount ends the handler with no
		' message.
		RigaValida = Not String.IsNullOrEmpty(Convert.ToString(DataGrid2.Rows(C_rig).Cells("idconto").Value)) AndAlso Not String.IsNullOrEmpty(Convert.ToString(DataGrid2.Rows(C_rig).Cells("idcontocp").Value)) AndAlso IsNumeric(DataGrid2.Rows(C_rig).Cells("importoprelievi").Value) AndAlso IsNumeric(DataGrid2.Rows(C_rig).Cells("importodepositi").Value) AndAlso IsNumeric(DataGrid2.Rows(C_rig).Cells("europrelievi").Value) AndAlso IsNumeric(DataGrid2.Rows(C_rig).Cells("eurodepositi").Value)
		If Not RigaValida Then
			Exit Sub
		End If
		' The tests below run in a fixed order and only the first match acts. For example, a row
		' whose idconto is F_ContoTransfers opens a transfer form even if its idcontocp equals a
		' warning account tested further down.
		If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoTransfers Then
			' Replicate and the project, site and currency ids are set before LoadForm is called.
			' They stay in shared variables after this form hides.
			Replicate = True
			Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
			C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
			Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
			Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
			' The euro net, withdrawals minus deposits, picks the form. For example, europrelievi
			' 1200 and eurodepositi 0 give 1200, which opens transferhq_IE. A net of 0 or less
			' opens the currency-change form instead.
			If DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value > 0 Then
				LoadForm("transferhq_IE", True)
				transferhq_IE.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
				transferhq_IE.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
				transferhq_IE.Description.Text = "Currency received "
				' grossbirr takes the same difference in the row's own currency and NetTransferred
				' takes the euro one. Each late-bound result is converted to text on assignment.
				transferhq_IE.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
				transferhq_IE.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
			Else
				LoadForm("TransfersHQCambiaValutaIE", True)
				TransfersHQCambiaValutaIE.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
				' The currency-change form gets deposits minus withdrawals in the row's own
				' currency. The counterpart branch takes withdrawals minus deposits. For example,
				' deposits 3000 and withdrawals 0 give 3000.
				TransfersHQCambiaValutaIE.AmountInCurrency.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
			End If
			' N_transizione and Sede_Passaggio are zeroed. Hide only makes this form invisible, so
			' the instance stays loaded behind the opened form.
			N_transizione = 0
			Sede_Passaggio = 0
			Hide()
		Else
			' Mirror of the branch above for rows whose counterpart is the transfers account.
			' Every difference is taken the other way round, deposits minus withdrawals, so
			' amounts seen from this side come out with the same sign.
			If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_ContoTransfers Then
				Replicate = True
				Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
				C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
				Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
				Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
				' For example, eurodepositi 800 and europrelievi 0 give 800, so transferhq_IE
				' opens with net 800. A value of 0 or less opens the currency-change form with
				' withdrawals minus deposits.
				If DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value > 0 Then
					LoadForm("transferhq_IE", True)
					transferhq_IE.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					transferhq_IE.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					transferhq_IE.Description.Text = "Currency received "
					transferhq_IE.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
					transferhq_IE.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
				Else
					LoadForm("TransfersHQCambiaValutaIE", True)
					TransfersHQCambiaValutaIE.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					TransfersHQCambiaValutaIE.AmountInCurrency.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
				End If
				N_transizione = 0
				Sede_Passaggio = 0
				Hide()
			Else
				' Local transfer rows use the transferhqToHq form and also pass the matched
				' account through Id_conto, taken from whichever column matched.
				If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoTransfersDaLoco Then
					Replicate = True
					Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
					C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
					Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
					Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
					Id_conto = DataGrid2.Rows(C_rig).Cells("idconto").Value
					LoadForm("transferhqToHq", True)
					transferhqToHq.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					transferhqToHq.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
					transferhqToHq.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
					' Gross and net are first computed as withdrawals minus deposits, as in the
					' idconto transfer branch.
					transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
					transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
					' Adding 0 turns the text into a number for the sign test. When gross is
					' negative, both fields are recomputed the other way round and Check3 is
					' ticked. For example, importoprelievi 0 and importodepositi 2000 give -2000,
					' which becomes 2000 with Check3 checked. Only gross is tested, so net is
					' flipped with it whatever its own sign.
					If transferhqToHq.grossbirr.Text + 0 < 0 Then
						transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
						transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
						transferhqToHq.Check3.CheckState = CheckState.Checked
					End If
					N_transizione = 0
					Sede_Passaggio = 0
					Hide()
				Else
					' Same filling and sign rule as the local-transfer branch. Here the match is
					' on idcontocp, so Id_conto comes from that column.
					If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_ContoInviiDaloco Then
						Replicate = True
						Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
						C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
						Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
						Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
						Id_conto = DataGrid2.Rows(C_rig).Cells("idcontocp").Value
						LoadForm("transferhqToHq", True)
						transferhqToHq.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
						transferhqToHq.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
						transferhqToHq.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
						transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
						transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
						If transferhqToHq.grossbirr.Text + 0 < 0 Then
							transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
							transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
							transferhqToHq.Check3.CheckState = CheckState.Checked
						End If
						N_transizione = 0
						Sede_Passaggio = 0
						Hide()
					Else
						' The send-from-local account matched on idconto instead, with Id_conto
						' taken from idconto.
						If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoInviiDaloco Then
							Replicate = True
							Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
							C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
							Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
							Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
							Id_conto = DataGrid2.Rows(C_rig).Cells("idconto").Value
							LoadForm("transferhqToHq", True)
							transferhqToHq.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
							transferhqToHq.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
							transferhqToHq.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
							transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
							transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
							If transferhqToHq.grossbirr.Text + 0 < 0 Then
								transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
								transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
								transferhqToHq.Check3.CheckState = CheckState.Checked
							End If
							N_transizione = 0
							Sede_Passaggio = 0
							Hide()
						Else
							' Counterpart-column version of the local-transfer match, reached only
							' when no earlier test matched.
							If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_ContoTransfersDaLoco Then
								Replicate = True
								Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
								C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
								Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
								Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
								Id_conto = DataGrid2.Rows(C_rig).Cells("idcontocp").Value
								LoadForm("transferhqToHq", True)
								transferhqToHq.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
								transferhqToHq.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
								transferhqToHq.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
								transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
								transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
								If transferhqToHq.grossbirr.Text + 0 < 0 Then
									transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
									transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
									transferhqToHq.Check3.CheckState = CheckState.Checked
								End If
								N_transizione = 0
								Sede_Passaggio = 0
								Hide()
							Else
								' The between-local send account is tested on idconto here and on
								' idcontocp next. It opens the same transferhqToHq form with the
								' same Check3 sign rule.
								If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoInviiTraloco Then
									Replicate = True
									Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
									C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
									Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
									Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
									Id_conto = DataGrid2.Rows(C_rig).Cells("idconto").Value
									LoadForm("transferhqToHq", True)
									transferhqToHq.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
									transferhqToHq.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
									transferhqToHq.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
									transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
									transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
									If transferhqToHq.grossbirr.Text + 0 < 0 Then
										transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
										transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
										transferhqToHq.Check3.CheckState = CheckState.Checked
									End If
									N_transizione = 0
									Sede_Passaggio = 0
									Hide()
								Else
									If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_ContoInviiTraloco Then
										Replicate = True
										Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
										C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
										Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
										Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
										Id_conto = DataGrid2.Rows(C_rig).Cells("idcontocp").Value
										LoadForm("transferhqToHq", True)
										transferhqToHq.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
										transferhqToHq.IdDataBilancio.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
										transferhqToHq.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
										transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
										transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
										If transferhqToHq.grossbirr.Text + 0 < 0 Then
											transferhqToHq.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
											transferhqToHq.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
											transferhqToHq.Check3.CheckState = CheckState.Checked
										End If
										N_transizione = 0
										Sede_Passaggio = 0
										Hide()
									Else
										' Local donor income rows open TransferhqLocoIncassoDonor
										' and also pass a contact through Id_Contatto.
										If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_AvereIntroitiLocoDonor Then
											Replicate = True
											Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
											C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
											Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
											Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
											Id_conto = DataGrid2.Rows(C_rig).Cells("idconto").Value
											' idContatto is read first and IDContattoCp then
											' overrides it when filled, so the counterpart contact
											' wins when both cells hold a value. If neither is
											' filled, Id_Contatto keeps its previous value.
											If Not IsNothing.IsNt(DataGrid2.Rows(C_rig).Cells("idContatto").Value) Then
												Id_Contatto = DataGrid2.Rows(C_rig).Cells("idContatto").Value
											End If

											If Not IsNothing.IsNt(DataGrid2.Rows(C_rig).Cells("IDContattoCp").Value) Then
												Id_Contatto = DataGrid2.Rows(C_rig).Cells("IDContattoCp").Value
											End If
											LoadForm("TransferhqLocoIncassoDonor", True)

											TransferhqLocoIncassoDonor.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
											TransferhqLocoIncassoDonor.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
											TransferhqLocoIncassoDonor.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
											TransferhqLocoIncassoDonor.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
											TransferhqLocoIncassoDonor.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
											' Same sign flip as the transfer forms, but no check
											' box is set on this form.
											If TransferhqLocoIncassoDonor.grossbirr.Text + 0 < 0 Then
												TransferhqLocoIncassoDonor.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
												TransferhqLocoIncassoDonor.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
											End If
											N_transizione = 0
											Sede_Passaggio = 0
											Hide()
										Else
											' From the counterpart side only IDContattoCp is read
											' for the contact. Id_conto comes from idcontocp.
											If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_AvereIntroitiLocoDonor Then
												Replicate = True
												Id_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
												C_SedeCompetenza = DataGrid2.Rows(C_rig).Cells("idsedecompetenza").Value
												Id_SedeAmm = DataGrid2.Rows(C_rig).Cells("idsedeamm").Value
												Id_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
												Id_conto = DataGrid2.Rows(C_rig).Cells("idcontocp").Value
												If Not IsNothing.IsNt(DataGrid2.Rows(C_rig).Cells("IDContattoCp").Value) Then
													Id_Contatto = DataGrid2.Rows(C_rig).Cells("IDContattoCp").Value
												End If
												LoadForm("TransferhqLocoIncassoDonor", True)

												TransferhqLocoIncassoDonor.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
												TransferhqLocoIncassoDonor.Iddate.Text = DataGrid2.Rows(C_rig).Cells("dataTransazione").Value
												TransferhqLocoIncassoDonor.Description.Text = DataGrid2.Rows(C_rig).Cells("Description").Value
												TransferhqLocoIncassoDonor.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importoprelievi").Value - DataGrid2.Rows(C_rig).Cells("importodepositi").Value
												TransferhqLocoIncassoDonor.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("europrelievi").Value - DataGrid2.Rows(C_rig).Cells("eurodepositi").Value
												If TransferhqLocoIncassoDonor.grossbirr.Text + 0 < 0 Then
													TransferhqLocoIncassoDonor.grossbirr.Text = DataGrid2.Rows(C_rig).Cells("importodepositi").Value - DataGrid2.Rows(C_rig).Cells("importoprelievi").Value
													TransferhqLocoIncassoDonor.NetTransferred.Text = DataGrid2.Rows(C_rig).Cells("eurodepositi").Value - DataGrid2.Rows(C_rig).Cells("europrelievi").Value
												End If
												N_transizione = 0
												Sede_Passaggio = 0
												Hide()
											Else
												' Rows on the send account are refused with the
												' warning. The project, site, currency and account
												' variables are not set, and this form stays shown.
												If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_ContoInvii Then
													MsgBox(S_WarnRegNonPermessaProcedura)
												Else
													If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_ContoInvii Then
														MsgBox(S_WarnRegNonPermessaProcedura)
													Else
														' Id_ContoIntroiti is tested on idconto only. A row
														' with that account only in idcontocp falls through
														' to the later tests.
														If DataGrid2.Rows(C_rig).Cells("idconto").Value = Id_ContoIntroiti Then
															MsgBox(S_WarnRegNonPermessaProcedura)
														Else
															' Both donor income accounts are refused from either
															' column with the same warning text.
															If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_DareIntroitiDonor Then
																MsgBox(S_WarnRegNonPermessaProcedura)
															Else
																If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_DareIntroitiDonor Then
																	MsgBox(S_WarnRegNonPermessaProcedura)
																Else
																	If DataGrid2.Rows(C_rig).Cells("idconto").Value = F_AvereIntroitiDonor Then
																		MsgBox(S_WarnRegNonPermessaProcedura)
																	Else
																		If DataGrid2.Rows(C_rig).Cells("idcontocp").Value = F_AvereIntroitiDonor Then
																			MsgBox(S_WarnRegNonPermessaProcedura)
																		Else
																			' A row matching none of the special accounts is not
																			' redirected. Instead this form's entry controls are
																			' cleared for a fresh entry.
																			DataCombo1.Text = ""
																			DataCombo2.Text = ""
																			' Both supplier codes go back to 0 along with the
																			' hidden supplier selectors.
																			C_fornitore = 0
																			C_fornitoreCp = 0
																			Label15.Visible = False
																			DataCombo1.Visible = False
																			DataCombo2.Visible = False
																			' The empty amount is written with a comma decimal
																			' separator.
																			Account.Text = "0,00"
																			Description.Text = ""
																			N_riga = 0
																			' N_rigaStampa copies N_riga, so both start at 0.
																			N_rigaStampa = N_riga
																			DataCombo1.Visible = False
																			DataCombo2.Visible = False
																			' Visualizza runs after the reset. N_riga and the
																			' two counters are then set to 0 again, so they read
																			' 0 whatever Visualizza left, and focus moves to
																			' DcProgetto.
																			Visualizza()

																			Sede_Passaggio = 0
																			N_transizione = 0
																			N_riga = 0
																			DcProgetto.Focus()
																		End If
																	End If

																End If
															End If
														End If
													End If
												End If
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				End If
			End If

		End If
	End Sub
End Class
