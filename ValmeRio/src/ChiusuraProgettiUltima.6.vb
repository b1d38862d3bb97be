' Drives a form that records an interim closing of a project's credits: the user enters a closing
' date, a registration date, the total credit, and then a share for each of donor, third party,
' local partner, NGO funds and other funds. The form's handlers share module-level state,
' including the project, contact and account ids, the Spese*Euro amounts, DateStart, DataComodo,
' and the recordsets rrcd0 and rrcd21. Order matters: the closing date's Enter key runs
' Carica_Dati and then CaricaCredito, and the date fields and both contact combos send focus back
' to the project combo while no project is set. Each amount box fills a default on Enter when it
' is empty, and commits on Enter or Tab with formatting, Totali and a fixed focus hop. The last
' box enables Command1, which posts through AggLgg_ChiudiCrediti.
Imports ADODB
Imports System.ComponentModel
Imports System.Data.OleDb


Partial Friend Class ChiusuraProgettiUltima
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Turns the picked third-party contact into its account through the contact's registry type,
	''' shows both stored names, and moves on to the third-party share.
	''' </summary>
	Private Sub DataComboT_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboT.SelectionChangeCommitted
		' Leaving early on an empty selection keeps C_ContattoTerzi from being set to Nothing.
		If DataComboT.SelectedValue Is Nothing Then Exit Sub
		' Errors from here on are skipped, so a failed lookup leaves the previous account in
		' place. The Close below runs on both branches; when no recordset was opened, its error is
		' swallowed too.
		On Error Resume Next
		' The contact id is joined unquoted into the WHERE clause below, so the query expects a
		' numeric value.
		C_ContattoTerzi = DataComboT.SelectedValue
		DataComboT.Text = DataComboT.GetItemText(DataComboT.SelectedItem)
		If Not IsNt(C_ContattoTerzi) Then
			' Only tipoanagrafica.IDConto is read from this join; the account belongs to the
			' contact's registry type, not to the contact row itself.
			TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoTerzi
			' rrcd21 is shared by every donor and third-party lookup in this form, so it has to be
			' closed again before the next Open.
			rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd21.EOF = False Then
				' When no row matches, C_ContoTerzi keeps the account of the previous selection.
				C_ContoTerzi = rrcd21.Fields("idconto").Value
			End If
		Else
			' An empty contact becomes 0, so the CaricaValore calls below always receive a number.
			C_ContattoTerzi = 0
		End If
		rrcd21.Close()
		' Both combos are refilled from the lookup tables, so they show the stored names rather
		' than the typed text.
		DCBItemT.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoTerzi)
		DataComboT.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoTerzi)
		QuotaTerzi.Focus()
	End Sub
	Private Sub DataComboT_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboT.Enter
		' While IsNt reports no project, focus goes back to the project combo so no third party is
		' picked without one.
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
			Exit Sub
		End If
		' Selecting the whole text lets the next keystroke replace the shown name.
		DataComboT.Select(0, Len(DataComboT.Text))
	End Sub
	Private Sub DataComboT_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataComboT.KeyPress
		' Enter (13) or Tab (9) repeats the lookup from SelectionChangeCommitted, using the last
		' committed contact rather than the typed text. Keep both copies in step.
		If Microsoft.VisualBasic.Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
			On Error Resume Next
			If Not IsNt(C_ContattoTerzi) Then
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoTerzi
				rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If rrcd21.EOF = False Then
					C_ContoTerzi = rrcd21.Fields("idconto").Value
				End If
			Else
				C_ContattoTerzi = 0
			End If
			rrcd21.Close()
			' Focus moves before the combos are refilled, so QuotaTerzi_Enter already reads the
			' C_ContoTerzi set just above.
			QuotaTerzi.Focus()
			DCBItemT.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoTerzi)
			DataComboT.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoTerzi)
		End If
	End Sub

	''' <summary>
	''' Resets the running amounts, then reads the project's start and extension dates, derives
	''' DateStart, the default closing date, DataComodo and N_revisione, and finally calls
	''' Ridimensiona. DataChiusura_KeyPress calls it before CaricaCredito.
	''' </summary>
	Private Sub Carica_Dati()
		' Without a project, nothing is reset and earlier values stay.
		If IsNt(C_Progetto) Then Exit Sub
		TotaleSpeseEuro = 0 : SpeseDonorEuro = 0 : SpeseTerziEuro = 0 : SpeseOngEuro = 0
		RegControlloImporto = 0
		RegDonorEuro = 0 : TotaleRegEuro = 0 : TotaleSpeseEuro = 0

		' IdDateStart is aliased to iddata, and the field reads below use that alias.
		sql = "Select IdDateStart as iddata,IdDateProroga from progetti where id = " & C_Progetto
		' This Open runs before the On Error statement below, so a failure here reaches the
		' caller.
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' DateStart is the day after IdDateStart. DateSerial rolls the day over, so 31/12/2020
		' gives 01/01/2021. With no start date, 01/01/1998 is used.
		If Not IsNt(rrcd0.Fields("iddata").Value) Then
			DateStart = DateSerial(Year(rrcd0.Fields("iddata").Value), Month(rrcd0.Fields("iddata").Value), Day(rrcd0.Fields("iddata").Value) + 1)
		Else : DateStart = DateSerial(1998, 1, 1)
		End If
		' The extension date fills the closing date only when the box is empty, so a date the user
		' typed is kept.
		If IsNt(DataChiusura.Text) = True AndAlso Not IsNt(rrcd0.Fields("IdDateProroga").Value) Then
			' Rebuilding with DateSerial keeps only the year, month and day of the extension date.
			DataChiusura.Text = DateSerial(Year(rrcd0.Fields("IdDateProroga").Value), Month(rrcd0.Fields("IdDateProroga").Value), Day(rrcd0.Fields("IdDateProroga").Value))
		End If
		rrcd0.Close()

		On Error Resume Next
		' DataComodo is the day after the closing date, with the same rollover. An unparsable date
		' is skipped by the error handling above.
		DataComodo = DateSerial(Year(DataChiusura.Text), Month(DataChiusura.Text), Day(DataChiusura.Text) + 1)
		' The revision is chosen by project and closing date, so it changes when the date box
		' changes.
		N_revisione = Seleziona_revisioneData(C_Progetto, CDate(DataChiusura.Text))
		Ridimensiona()
		Exit Sub
Errore:
		MsgBox(Err.Description)
		Resume Next
	End Sub
	''' <summary>
	''' Defaults the local-partner share from F_FondoData for the project, the closing date and
	''' account C_ContoPL.
	''' </summary>
	Private Sub QuotaPl_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaPl.Enter
		If IsNt(QuotaPl.Text) Then
			' The partner share is fetched only when the box is empty, so the user's edit survives
			' re-entering the field.
			QuotaPl.Text = F_FondoData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoPL)
		End If
		With QuotaPl : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub QuotaPl_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaPl.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		' 13 is Enter and 9 is Tab. Text that is not numeric keeps focus in the box and leaves the
		' totals alone.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(QuotaPl.Text) Then
				' TriState.False drops the leading zero, so 0.5 shows as ".50".
				QuotaPl.Text = FormatNumber(QuotaPl.Text, 2, TriState.False)
				' Totali runs after each committed share, so the totals follow every edit.
				Totali()
				DCBItemT.Focus()
			End If
		End If
		' KeyAscii is never changed in this handler, so the key reaches the box unchanged and
		' Handled stays false.
		eventArgs.KeyChar = Microsoft.VisualBasic.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	Private Sub QuotaAltriF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAltriF.Enter
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
			Exit Sub
		End If
		If IsNt(QuotaAltriF.Text) Then
			' The other-funds share defaults to what is left of the total. Example: total 1000,
			' third party 200, donor 500, partner 100, NGO 50 gives 150. It is computed only when
			' the box is empty.
			SpeseOngEuro = TotaleSpeseEuro - SpeseTerziEuro - SpeseDonorEuro - SpesePartnerEuro - SpeseFOngEuro
			' The subtraction uses the global amounts as they were last set, not the current box
			' texts; QuotaAltriF_KeyPress re-reads every box before totalling.
			QuotaAltriF.Text = SpeseOngEuro
		End If
		With QuotaAltriF : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub QuotaAltriF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaAltriF.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(QuotaAltriF.Text) Then
				QuotaAltriF.Text = FormatNumber(QuotaAltriF.Text, 2, TriState.False)
				' All five shares are re-read from their boxes because any of them may have been
				' edited. CDbl needs every box to hold a number.
				TotaleSpeseEuro = CDbl(CreditoTotale.Text)
				SpeseDonorEuro = CDbl(QuotaDonor.Text)
				SpeseTerziEuro = CDbl(QuotaTerzi.Text)
				SpesePartnerEuro = CDbl(QuotaPl.Text)
				SpeseFOngEuro = CDbl(QuotaOng.Text)
				SpeseOngEuro = CDbl(QuotaAltriF.Text)
				' The total to record is the sum of the shares. It equals CreditoTotale only when
				' the other-funds share was left as computed.
				TotaledaReg.Text = FormatNumber(SpeseDonorEuro + SpeseTerziEuro + SpesePartnerEuro + SpeseFOngEuro + SpeseOngEuro, 2)
				' Command1 is enabled only after this step.
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
		eventArgs.KeyChar = Microsoft.VisualBasic.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	Private Sub CreditoTotale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CreditoTotale.Enter
		With CreditoTotale : .Select(0, Len(.Text)) : End With
	End Sub
	''' <summary>
	''' CreditoTotale is the first amount in the chain. From here focus goes to the donor account
	''' combo, then QuotaDonor, DCBItemPL, QuotaPl, DCBItemT, QuotaTerzi, DCBitemOng, QuotaOng,
	''' DcBitemAF, QuotaAltriF and finally Command1.
	''' </summary>
	Private Sub CreditoTotale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CreditoTotale.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(CreditoTotale.Text) Then
				CreditoTotale.Text = FormatNumber(CreditoTotale.Text, 2, TriState.False)
				Totali()
				DCBItemD.Focus()
			End If
		End If
		eventArgs.KeyChar = Microsoft.VisualBasic.Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>Posts the closing (AggLgg_ChiudiCrediti) once project, dates and shares are set; the
	''' registration date must pass ControllaDate for the project.</summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Or evaluates every test, and the amounts are not checked again here. Project, closing
		' date and registration date are all required.
		If IsNt(C_Progetto) Or IsDate(DataChiusura.Text) = False Or IsDate(DataRegistrazione.Text) = False Then
			MsgBox(S_NonCompleto)
			Exit Sub
		End If
		' The registration date is passed as both bounds, so ControllaDate checks a single day for
		' this project and Id_SedeGlobale.
		If ControllaDate(CDate(DataRegistrazione.Text), CDate(DataRegistrazione.Text), C_Progetto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			DataRegistrazione.Focus()
			Exit Sub
		End If
		' Answering No leaves every box and global as entered, so the post can be retried.
		If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AggLgg_ChiudiCrediti()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' The button is refused until a closing date exists, so focus goes back to it.
	''' </summary>
	Private Sub Command1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Enter
		If IsNt(DataChiusura.Text) Then DataChiusura.Focus()
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub
	''' <summary>
	''' Back_Form runs on every close, whether it comes from Command2 or the window's own close box.
	''' </summary>
	Private Sub ChiusuraProgettiUltima_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Call Back_Form()
	End Sub
	Private Sub DataChiusura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataChiusura.Enter
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
			Exit Sub
		End If
		With DataChiusura : .Select(0, Len(.Text)) : End With
	End Sub
	''' <summary>
	''' Only a valid date loads data. Carica_Dati runs first, so the amounts are reset and
	''' DataComodo and N_revisione match the new date before CaricaCredito runs.
	''' </summary>
	Private Sub DataChiusura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataChiusura.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsDate(DataChiusura.Text) Then
				Me.Cursor = System.Windows.Forms.Cursors.AppStarting
				Carica_Dati()
				CaricaCredito()
				Me.Cursor = System.Windows.Forms.Cursors.Default
				DataRegistrazione.Focus()
			End If
		End If
	End Sub
	Private Sub DataRegistrazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataRegistrazione.Enter
		' Defaults the registration date to the day after the closing date. Example: closing
		' 30/06/2021 gives 01/07/2021. A date already typed is kept.
		If IsNt(DataRegistrazione.Text) And IsDate(DataChiusura.Text) Then DataRegistrazione.Text = DataComodo
		With DataRegistrazione : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub DataRegistrazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataRegistrazione.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsDate(DataRegistrazione.Text) Then
				' This is the same single-day check as in Command1_Click; a rejected date keeps
				' focus here.
				If Not ControllaDate(CDate(DataRegistrazione.Text), CDate(DataRegistrazione.Text), C_Progetto, Id_SedeGlobale) Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Exit Sub
				End If
				CreditoTotale.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Mirrors the third-party handler for the donor: the contact resolves to C_ContoDonor, and
	''' focus moves to QuotaDonor.
	''' </summary>
	Private Sub DataComboD_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboD.SelectionChangeCommitted
		If DataComboD.SelectedValue Is Nothing Then Exit Sub
		On Error Resume Next
		C_ContattoDonor = DataComboD.SelectedValue
		DataComboD.Text = DataComboD.GetItemText(DataComboD.SelectedItem)
		If Not IsNt(C_ContattoDonor) Then
			TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoDonor
			rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd21.EOF = False Then
				C_ContoDonor = rrcd21.Fields("idconto").Value
			End If
		Else
			C_ContattoDonor = 0
		End If
		rrcd21.Close()
		DCBItemD.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDonor)
		DataComboD.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoDonor)
		QuotaDonor.Focus()
	End Sub
	Private Sub DataComboD_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboD.Enter
		If IsNt(C_Progetto) Then
			DCProgettoL.Focus()
			Exit Sub
		End If
		DataComboD.Select(0, Len(DataComboD.Text))
	End Sub
	''' <summary>
	''' Enter or Tab repeats the donor lookup from SelectionChangeCommitted with the last committed
	''' donor contact; both copies must stay in step.
	''' </summary>
	Private Sub DataComboD_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataComboD.KeyPress
		If Microsoft.VisualBasic.Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
			On Error Resume Next
			If Not IsNt(C_ContattoDonor) Then
				TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & C_ContattoDonor
				rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If rrcd21.EOF = False Then
					C_ContoDonor = rrcd21.Fields("idconto").Value
				End If
			Else
				C_ContattoDonor = 0
			End If
			rrcd21.Close()
			QuotaDonor.Focus()
			DCBItemD.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDonor)
			DataComboD.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoDonor)
		End If
	End Sub
	''' <summary>
	''' Records the grid's first visible row and its current row for later repositioning.
	''' </summary>
	Private Sub DataGrid5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid5.Click
		If IsNt(DataGrid5.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart5 = DataGrid5.FirstDisplayedScrollingRowIndex
		' PosDgv5 is zeroed first, so if CurrentRow is Nothing the skipped error leaves it at 0
		' rather than at a stale row.
		PosDgv5 = 0
		PosDgv5 = DataGrid5.CurrentRow.Index
	End Sub
	''' <summary>
	''' Option10 and Option11 act as a pair. Clearing the other one raises its CheckedChanged, which
	''' does nothing because it is unchecked, so CaricaDcBitem runs once per switch.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
		If eventSender.Checked Then
			Option11.Checked = False
			CaricaDcBitem()
		End If
	End Sub
	Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			CaricaDcBitem()
		End If
	End Sub
	''' <summary>
	''' The donor share defaults from F_IntroitiData, while the partner, third-party and NGO shares
	''' use F_FondoData.
	''' </summary>
	Private Sub QuotaDonor_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaDonor.Enter
		If IsNt(QuotaDonor.Text) Then
			QuotaDonor.Text = F_IntroitiData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoDonor)
		End If
		With QuotaDonor : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub QuotaDonor_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaDonor.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(QuotaDonor.Text) Then
				QuotaDonor.Text = FormatNumber(QuotaDonor.Text, 2, TriState.False)
				Totali()
				DCBItemPL.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Defaults the third-party share for account C_ContoTerzi, which DataComboT set, and only when
	''' the box is empty.
	''' </summary>
	Private Sub QuotaTerzi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaTerzi.Enter
		If IsNt(QuotaTerzi.Text) Then
			QuotaTerzi.Text = F_FondoData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoTerzi)
		End If
		With QuotaTerzi : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub QuotaTerzi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaTerzi.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(QuotaTerzi.Text) Then
				QuotaTerzi.Text = FormatNumber(QuotaTerzi.Text, 2, TriState.False)
				Totali()
				' After the third-party share, focus goes to the NGO account combo.
				DCBitemOng.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Defaults the NGO-funds share for account C_ContoOng, and only when the box is empty.
	''' </summary>
	Private Sub QuotaOng_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaOng.Enter
		If IsNt(QuotaOng.Text) Then
			QuotaOng.Text = F_FondoData(0, C_Progetto, CDate(DataChiusura.Text), C_ContoOng)
		End If
		With QuotaOng : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub QuotaOng_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaOng.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(QuotaOng.Text) Then
				QuotaOng.Text = FormatNumber(QuotaOng.Text, 2, TriState.False)
				Totali()
				' After the NGO share, focus goes to the other-funds account combo and then to
				' QuotaAltriF, whose commit enables Command1.
				DcBitemAF.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' Sets the label captions from Id_LinguaClient. Errors are skipped, so a missing label does
	''' not stop the others.
	''' </summary>
	Private Sub TraduciFormChiusuraProgettiUltima()
		On Error Resume Next
		' Any code other than EN, ES, PO or FR falls back to the Italian labels.
		Select Case Id_LinguaClient
			Case "EN"
				' Label24 reads the same in every language.
				Label1.Text = "Period Closing Date" : Label10.Text = "Quote - Own" : Label11.Text = "Other Partners Quote" : Label13.Text = "Total" : Label17.Text = "Project"
				Label2.Text = "Quote Local Partner" : Label21.Text = "Interim Closure Project" : Label24.Text = "A---->Z" : Label25.Text = "View: Digit B.Items" : Label26.Text = "Interim"
				Label3.Text = "Other NGO Reserves" : Label4.Text = "Name" : Label5.Text = "Project Receivebles" : Label6.Text = "Record Date" : Label8.Text = "Donor contribution"
			Case "ES"
				Label1.Text = "Fecha de Cierre" : Label10.Text = "% - Ong" : Label11.Text = "% Otros socios" : Label13.Text = "Totales" : Label17.Text = "Proyecto"
				Label2.Text = "% Partner" : Label21.Text = "Cierre del proyecto provisional" : Label24.Text = "A---->Z" : Label25.Text = "Ver: Dígito B.Artículos" : Label26.Text = "Provisional"
				Label3.Text = "Otras reservas de ONG" : Label4.Text = "Nombre" : Label5.Text = "Crédito del proyecto R" : Label6.Text = "Fecha de Registro" : Label8.Text = "Contribuciones Donantes"
			Case "PO"
				Label1.Text = "Data Fechando período" : Label10.Text = "Taxar Ong" : Label11.Text = "% outros parceiros" : Label13.Text = "Totais" : Label17.Text = "Projeto"
				Label2.Text = "Taxa Partner" : Label21.Text = "Encerramento Interino Projeto" : Label24.Text = "A---->Z" : Label25.Text = "Visualizar: Dígito B.Itens" : Label26.Text = "Intercalar"
				Label3.Text = "Outras reservas de ONGs" : Label4.Text = "Nome" : Label5.Text = "Crédito do Projeto R" : Label6.Text = "Data de Entrada" : Label8.Text = "Contribuição Donor"
			Case "FR"
				Label1.Text = "Date Fermeture période" : Label10.Text = "Taux Ong" : Label11.Text = "% d'autres partenaires" : Label13.Text = "Totaux" : Label17.Text = "Projet"
				' ChrW(160) is a non-breaking space, which keeps the French space before the colon
				' from splitting the label across lines.
				Label2.Text = "Taux Partenaire L" : Label21.Text = "Clôture Interim Projet" : Label24.Text = "A---->Z" : Label25.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items" : Label26.Text = "Intérimaire"
				Label3.Text = "Autres réserves d'ONG" : Label4.Text = "Nom" : Label5.Text = "Crédit de projet R" : Label6.Text = "Date d'inscription" : Label8.Text = "Contribution des donateurs"
			Case Else
				Label1.Text = "Data chiusura  periodo" : Label10.Text = "Quota Ong" : Label11.Text = "Quota altri Partners" : Label13.Text = "Totali" : Label17.Text = "Progetto"
				Label2.Text = "Quota Partner L" : Label21.Text = "Chiusura Interim Progetto" : Label24.Text = "A---->Z" : Label25.Text = "Visualizza: Digit B.Items" : Label26.Text = "Interim"
				Label3.Text = "Altre Riserve ONG" : Label4.Text = "Nome" : Label5.Text = "Credito Prog. R" : Label6.Text = "Data Registrazione" : Label8.Text = "Apporto Donor"
		End Select
	End Sub
End Class
