' Keyboard and mouse handlers for a form with two grids and a date box. On DataGrid1, keys act on
' the bookkeeping rows of the partitadoppiaextra table: print, delete, flag all or unflag all, or
' set Spuntati before calling Ridimensiona. A double-click on DataGrid2 copies the clicked row's
' values into the shared C_ filter fields. Ctrl+N on DataGrid2 fills the shared *DebitoDC fields,
' ImportoDiffCambi and the badge fields, then opens I_DiffCambi and hides this form. Every handler
' writes its grid's scroll and row position into shared PosStart/PosDgv fields before acting.
Partial Friend Class MovimentiFiltri_PdExtra
	Inherits System.Windows.Forms.Form

	Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next

		If DataGrid1 Is Nothing Then
			Exit Sub
		End If

		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If


		' Everything below runs only when NomeContabilità equals "partitadoppiaextra", ignoring
		' case. F12 above works in any ledger.
		If LCase(NomeContabilità) <> LCase("partitadoppiaextra") Then Exit Sub

		On Error Resume Next


		If IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		If IsNt(eventArgs.KeyCode) Then

			Exit Sub

		End If

		' And binds tighter than Or, so this reads (Ctrl and "[") or F3. F3 alone shows the key
		' help.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
			MsgBox(S_InfoCtrlA_Checked() & vbNewLine & S_InfoCtrlB_UnChecked() & vbNewLine & S_InfoCtrlE_All() & vbNewLine & vbNewLine & S_InfoCtrlF_Project() & vbNewLine & vbNewLine & S_InfoCtrlD_Delete() & vbNewLine & S_InfoCtrlR_RemFilters() & vbNewLine & S_InfoCtrlZ_FlagtAll() & vbNewLine & S_InfoCtrlX_UnFlagAll())
			Exit Sub
		End If

		' The row's transaction number and site are stored on every key release that gets this
		' far, even without Ctrl.
		N_transizione = DataGrid1.Rows.Item(PosDgv1).Cells("numerotransazione").Value

		Sede_Passaggio = DataGrid1.Rows.Item(PosDgv1).Cells("idsede").Value

		If eventArgs.Control = False Then Exit Sub

		If IsNt(DataGrid1.Rows.Item(PosDgv1).Cells("numerotransazione").Value) Then Exit Sub
		' Rows with a negative transaction number get none of the Ctrl actions below.
		If DataGrid1.Rows.Item(PosDgv1).Cells("numerotransazione").Value < 0 Then Exit Sub
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.P Then
			N_transizione = DataGrid1.Rows.Item(PosDgv1).Cells("numerotransazione").Value
			Sede_Passaggio = DataGrid1.Rows.Item(PosDgv1).Cells("idsede").Value
			Call StampaCover()
			Exit Sub
		End If
		' Ctrl+F calls Ridimensiona only when IsNt does not hold for Id_Progetto. Otherwise it
		' falls through to the remaining checks, none of which match F.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
			'apre id_progetto
			If Not IsNt(Id_Progetto) Then
				Ridimensiona()
				Exit Sub
			End If
		End If
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.A Then
			Spuntati = True
			Ridimensiona()
			Exit Sub
		End If
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
			Spuntati = False
			Ridimensiona()
			Exit Sub
		End If

		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.E Then
			Spuntati = False
			Ridimensiona()
			Exit Sub
		End If
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.D Then

			' Deletion needs the AB_Cancella permission. Answering No clears N_transizione and
			' Sede_Passaggio to 0.
			If AB_Cancella = False Then
				MsgBox(S_NonAutorizzato())
				Exit Sub
			End If

			If Not IsNt(DataGrid1.Rows.Count) Then

				If MsgBox(S_Delete(), vbQuestion + vbYesNo) = vbNo Then

					N_transizione = 0
					Sede_Passaggio = 0
					Exit Sub
				End If
				' The rows removed are those matching the current row's transaction number, site
				' and project together. The values are concatenated straight into the SQL text.
				sql = "delete from partitadoppiaextra"
				sql = sql & vbNewLine & " where numerotransazione = " & DataGrid1.Rows.Item(PosDgv1).Cells("numerotransazione").Value
				sql = sql & vbNewLine & " and idsede = " & DataGrid1.Rows.Item(PosDgv1).Cells("idsede").Value
				sql = sql & vbNewLine & " and idprogettorendiconto = " & DataGrid1.Rows.Item(PosDgv1).Cells("idprogettorendiconto").Value
				Call EseguiSqlComm(sql)
				Ridimensiona()

			End If

		End If

		If IsNt(DataGrid1.Rows.Count) Then Exit Sub

		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
			If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
			'spunta tutto
			On Error Resume Next
			' One UPDATE per grid row, keyed by idtransazione. With 3 rows, C_rig takes 0, 1 and
			' 2, and the loop stops at 3. Under Resume Next, a row whose update fails is skipped
			' and the loop continues.
			C_rig = 0
			Do Until C_rig = DataGrid1.Rows.Count
				Sql = "update partitadoppiaextra set Spunta=1 where  idtransazione=" & DataGrid1.Rows.Item(C_rig).Cells("idtransazione").Value
				Call EseguiSqlComm(sql)
				C_rig = C_rig + 1
			Loop
			Ridimensiona()
		End If

		' Same per-row loop as Ctrl+Z, but it sets spunta to 0.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
			If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
			On Error Resume Next
			C_rig = 0
			Do Until C_rig = DataGrid1.Rows.Count
				Sql = "update partitadoppiaextra set spunta=0 where  idtransazione=" & DataGrid1.Rows.Item(C_rig).Cells("idtransazione").Value
				Call EseguiSqlComm(sql)
				C_rig = C_rig + 1
			Loop
			Ridimensiona()
		End If

	End Sub

	Private Sub DataGrid2_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick


		If IsNt(DataGrid2.Rows.Count) Then Exit Sub

		On Error Resume Next
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

		' PosDgv2 is zeroed first, so it is 0 rather than stale if reading CurrentRow fails under
		' Resume Next.
		PosDgv2 = 0
		PosDgv2 = DataGrid2.CurrentRow.Index
		Pos2 = DataGrid2.CurrentRow.Index

		C_rig = Pos2

		' Each ticked checkbox copies one column of the clicked row into its filter field.
		' Unticked ones leave the previous filter value in place.
		If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then C_Conto = DataGrid2.Rows.Item(C_rig).Cells("idconto").Value
		If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then C_gruppoMastro = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("IdGruppo").Value
		If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then C_Progetto = DataGrid2.Rows.Item(C_rig).Cells("idprogettorendiconto").Value
		If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then C_SedeCompetenza = DataGrid2.Rows.Item(C_rig).Cells("IdSedeCompetenza").Value
		If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then C_SedeAmm = DataGrid2.Rows.Item(C_rig).Cells("IdSedeAmm").Value
		If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then C_Valuta = DataGrid2.Rows.Item(C_rig).Cells("IdValuta").Value
		If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_Fornitore = DataGrid2.Rows.Item(C_rig).Cells("idcontatto").Value
			' The badge is looked up from the contact's id. CheckBox11 then blanks it, so the
			' filter uses the contact alone.
			If Not IsNt(C_Fornitore) Then C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)

			If CheckBox11.CheckState = System.Windows.Forms.CheckState.Checked Then C_Badge = ""
		End If

		If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then

			C_Badge = DataGrid2.Rows.Item(C_rig).Cells("Badge").Value

			If Len(C_Badge) > 9 Then
				C_Fornitore = CaricaLikeValore("contatti", "idcontatto", "nomesocietà", C_Badge)
				C_Badge = CaricaLikeValore("contatti", "BADGE", "nomesocietà", C_Badge)
			End If


			C_Fornitore = CaricaLikeValore("contatti", "idcontatto", "badge", C_Badge)

			If CheckBox11.CheckState = System.Windows.Forms.CheckState.Checked Then C_Badge = ""
		End If

		Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
		Ridimensiona()


		TabPage3.Focus()
		DCSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_Sede)
		DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

		DcTipo1.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)

		' The combo texts show descriptions looked up from the current filter ids. Where a lookup
		' finds nothing, CaricaValore's result is shown as is.
		DataContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Fornitore)
		DataContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Fornitore)
		' When only a badge is known, the contact name is found by matching the badge instead.
		If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
			DataContatti.Text = CaricaLikeValore("contatti", "nomesocietà", "badge", C_Badge)
		End If

		' The SQL expression is passed as the column argument to CaricaValore. RadioButton0 shows
		' ContoReport first; every other choice shows NomeConto first.
		If RadioButton2.Checked = True Then
			sql = " NomeConto + ' ' + ContoReport"
		ElseIf RadioButton0.Checked = True Then
			sql = " ContoReport + ' ' + NomeConto"
		ElseIf RadioButton1.Checked = True Then
			sql = " NomeConto + ' ' + ContoReport"
		Else
			sql = " NomeConto + ' ' + ContoReport"
		End If

		DataBItem.Text = CaricaValore("conti", sql, "idconto", C_Conto)

		' RadioButton3 puts budgetitem before Dettagli; otherwise Dettagli comes first.
		Select Case True
			Case RadioButton3.Checked

				sql = "budgetitem +'  '+ Dettagli"

			Case Else

				sql = "Dettagli +'  '+ budgetitem"

		End Select
	End Sub

	Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

		'***** very important
		On Error Resume Next
		If DataGrid2 Is Nothing Then
			Exit Sub
		End If
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub

		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

		PosDgv2 = 0
		PosDgv2 = DataGrid2.CurrentRow.Index

		If IsNt(eventArgs.KeyCode) Then Exit Sub

		' Any release of C exits at once, with or without Ctrl.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.C Then Exit Sub

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next
			Exit Sub
		End If


		On Error Resume Next

		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then

			MsgBox(S_InfoDbC_F() & vbNewLine & S_InfoCtrlN_ExcDiff() & vbNewLine)

			Exit Sub
		End If
		If eventArgs.Control = False Then Exit Sub

		' Ctrl+N needs an account or a contact on the row, a currency other than IdValuta 1001,
		' and both Check10 and Check8 ticked, since project and currency come from the row.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.N Then
			Dim C_Valuta_Day As Double

			Dim ValEuro As Double

			Dim C_ContoRiga As Double
			Dim C_contatto As Double

			C_ContoRiga = 0
			C_contatto = 0
			C_ContoRiga = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idconto").Value
			C_contatto = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idContatto").Value
			If IsNt(C_ContoRiga) And IsNt(C_contatto) Then

				MsgBox(S_WarnNonConsentito())
				Exit Sub
			End If
			If DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value = 1001 Then
				MsgBox(S_WarnNonConsentito() + vbNewLine + "In Euro !!!")
				Exit Sub
			End If
			If IsNt(DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("Currency").Value) = True Then
			End If
			If Check10.CheckState <> System.Windows.Forms.CheckState.Checked Then
				MsgBox(S_WarnNonConsentitoSaldo())
				Exit Sub
			End If
			If Check8.CheckState <> System.Windows.Forms.CheckState.Checked Then
				MsgBox(S_WarnNonConsentitoSaldo())
				Exit Sub
			End If
			Ripeti = True

			Pos2 = DataGrid2.CurrentRow.Index

			On Error Resume Next
			C_Valuta_Day = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("Currency").Value
			ValEuro = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("Euro").Value

			If IsNt(ValEuro) Then
				MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")
				Exit Sub
			End If

			' The badge comes from BadgeFindDG2, falling back to P_Badge when that finds none.
			P_BadgeOri = BadgeFindDG2()

			If Not IsNt(P_Badge) And IsNt(P_BadgeOri) Then P_BadgeOri = P_Badge

			C_ValutaDC = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value

			' Without the account filter, the debit account comes from FId_contoOng for the group
			' chosen via double-click (C_gruppoMastro). With it, the row's idconto is used.
			If Check15.CheckState <> System.Windows.Forms.CheckState.Checked Then
				C_ContoDebitoDC = FId_contoOng(C_gruppoMastro)
			Else
				C_ContoDebitoDC = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idconto").Value
			End If
			C_progetto_DebitoDC = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idprogettorendiconto").Value
			If Not IsNt(C_progetto_DebitoDC) Then
				'devesetrovare lasede giusta alle voci di rilevazione del progetto 
				If C_progetto_DebitoDC > 10000001 Then
					C_SedeCompetenzaDebitoDC = Sede_progetto(C_progetto_DebitoDC)
				Else
					C_SedeCompetenzaDebitoDC = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idsedecompetenza").Value
				End If
			End If

			C_SedeAmmDebitoDC = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value
			C_ContattoDebitoDC = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idContatto").Value

			' Each failed check below resets all *DebitoDC fields, the currency and both badges
			' before exiting, so no partial set is left behind.
			If IsNt(C_ContoDebitoDC) Then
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


			If IsNt(C_ValutaDC) Then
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

			If IsNt(C_progetto_DebitoDC) Then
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
			If IsNt(C_SedeCompetenzaDebitoDC) Then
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
			If IsNt(C_SedeAmmDebitoDC) Then
				' A missing administrative site defaults to the competence site.
				C_SedeAmmDebitoDC = C_SedeCompetenzaDebitoDC
			End If
			' The shared DC fields and the amount are all set before I_DiffCambi is loaded. The
			' new form's date is copied from DataFine, and this form is hidden rather than closed.
			ImportoDiffCambi = 0
			ImportoDiffCambi = ValEuro
			LoadForm("I_DiffCambi", True)
			I_DiffCambi.Iddate.Text = DataFine.Text
			Me.Hide()
		End If

	End Sub

	Private Sub DataInizio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataInizio.DoubleClick
		'carica data
		On Error Resume Next
		' Double-clicking fills the start date with the F_DataEsercizio value. C_DataBilancio is
		' refreshed at the same time.
		C_DataBilancio = F_DataBilancio()
		C_DataEsercizio = F_DataEsercizio()
		DataInizio.Text = C_DataEsercizio
	End Sub

	Private Sub DataInizio_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		If IsNt(DataInizio.Text) = False Then
		End If
		' Selecting all the text on entry makes typing replace the whole date.
		With DataInizio
			.Select(0, Len(.Text))
		End With

	End Sub
End Class
