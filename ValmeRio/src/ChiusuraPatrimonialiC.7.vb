' Closes the ticked balances listed in a staging table named by NomeTabella. Three buttons follow
' one path. Each validates the description and dates, then checks the registration date against
' each ticked row's project, then reads the ticked rows and posts each one through ChiudiAEuro
' (Command7, Command2) or Estingui (Command1). After posting, each path calls P_AggiornaLocoSerie
' over Inizio and Fine, clears the staging table through Prepara_inserimento and reloads the list
' with CaricaChiusure. Data moves through shared fields and recordsets rather than parameters:
' rrcd0, rrcd3, rrcd4, Inizio, Fine, SalvaSC and SalvaSA.
Imports ADODB

Partial Friend Class ChiusuraPatrimonialiC
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Resets the form for a new selection by clearing the project choice, the row counter and the
	''' staging table. It does nothing while the shared Errore flag is True, and the handlers below
	''' set that flag on bad input without clearing it.
	''' </summary>
	Private Sub Prepara_inserimento()
		If Errore = True Then Exit Sub

		C_Progetto = 0
		DcProgettoL.Text = "Seleziona"


		N_riga = 0
		' There is no where clause, so every staging row is deleted, ticked or not.
		EseguiSqlComm("delete from " & NomeTabella)

		' Focus errors are ignored, for example when the control cannot take focus.
		On Error Resume Next
		DataCombo2.Focus()
	End Sub

	''' <summary>
	''' Ticking the box reloads the list, then the totals, then the layout, in that order.
	''' </summary>
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		CaricaChiusure()
		CalcolaTotali()
		Ridimensiona()
	End Sub

	''' <summary>
	''' A contact is required. It is handed over through the shared Id_Fornitore field, so that
	''' field must be set before LoadForm opens the filter form.
	''' </summary>
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		If IsNt(C_Contatto) = True Then Exit Sub
		Id_Fornitore = C_Contatto
		LoadForm("MovimentiFiltri_Pd", False)
	End Sub

	''' <summary>
	''' Posts a euro entry for each ticked row whose euro balance is not zero. IdSedeCompetenza is
	''' used for both office arguments, with the row's own IdValuta.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		If IsNt(Descrizione.Text) Then Errore = True : Descrizione.Focus() : Exit Sub
		If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
		If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub
		If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
		If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub

		' From here on errors are ignored, so a failing Open or field read does not stop the
		' handler.
		On Error Resume Next
		With rrcd3
			' Pre-check: if any ticked row (Spunta = -1) fails the date check, the handler leaves
			' before anything is posted. C_ProgettoTemp is the row's project, used for the check
			' and to name that project in the message.
			.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While .EOF = False
				C_ProgettoTemp = .Fields("idprogettorendiconto").Value

				' The check uses the row's own project, not the global Id_Progetto.
				If .Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then _
					MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp)) : DataReg.Focus() : .Close() : Exit Sub

				.MoveNext()
			Loop
			.Close()
		End With
		Ridimensiona()
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub

		On Error Resume Next
		' PosDgv1 is zeroed first, so it stays 0 when CurrentRow is Nothing and the next line
		' fails silently.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index

		id_Progetto = 10000001

		' This second date check uses the fixed project id set just above and the global office,
		' not the rows' projects.
		If ControllaDate(DataReg.Text, DataReg.Text, Id_Progetto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate)
			DataReg.Focus()
		Else
			DataGrid1.Rows(0).Selected = True
			' These shared flags are set before posting. On this path the administrative office is
			' not kept.
			SalvaSC = True
			SalvaSA = False
			ProgressBar1.Visible = True
			' Spunta holds -1 when a row is ticked, but any non-zero value is selected here.
			sql = "select * from " & NomeTabella & " where not spunta = 0"

			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' When no rows are ticked, nothing is posted and the staging table is simply cleared.
			If rrcd0.EOF Then
				Close_rrcd()
				Prepara_inserimento()
			Else
				Tbloutput1 = "select * from partitadoppia where idtransazione =0"
				' rrcd4 is opened once before the loop and stays open across all rows.
				rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				Do While Not rrcd0.EOF
					' Each balance is withdrawals minus deposits. For example, europrelievi 150
					' and eurodepositi 100 give Euro = 50, while a row with Euro = 0 posts
					' nothing.
					importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
					Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
					If Euro <> 0 Then ChiudiAEuro(rrcd0.Fields("IdSedeCompetenza").Value, rrcd0.Fields("IdSedeCompetenza").Value, rrcd0.Fields("IdValuta").Value)
					' faccio avanzare la barra del programma
					If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
						PosizioneBarra += PassiBarra
					Else
						PosizioneBarra = 0
					End If
					ProgressBar1.Value = PosizioneBarra
					' *****************
					rrcd0.MoveNext()
				Loop
				Close_rrcd()
				' Inizio and Fine are not reset in this handler, so they hold whatever the posting
				' calls or an earlier run left in them.
				P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
				CreaQueryBilanci()
				Sede_Passaggio = 0
				ProgressBar1.Visible = False
				Prepara_inserimento()    'pulisco la griglia di appoggio e il combo progetto
				Ridimensiona()
				CaricaChiusure()
			End If
		End If
	End Sub

	''' <summary>
	''' Both dates must be filled before a project is applied. Otherwise focus moves to the empty
	''' date and the selection is ignored.
	''' </summary>
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
		If IsNt(Data.Text) Then Data.Focus() : Exit Sub
		If IsNt(DataReg.Text) Then DataReg.Focus() : Exit Sub
		Cursor = System.Windows.Forms.Cursors.Default
		C_Progetto = DcProgettoL.SelectedValue
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		CaricaChiusure()
		On Error Resume Next

		' The ignored error covers an empty grid that has no row 0.
		DataGrid1.Rows(0).Selected = True
	End Sub

	''' <summary>
	''' Entering the combo drops the current project and shows the title looked up for id 0. The
	''' text is fully selected so that typing replaces it.
	''' </summary>
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		C_Progetto = 0
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		DcProgettoL.Select(0, Len(DcProgettoL.Text))
	End Sub

	''' <summary>
	''' This follows the Command7 flow, but each ticked row goes through Estingui and the
	''' registration range is reported at the end. The project pre-check and the confirmation come
	''' before the description and date checks. The pre-check also runs before On Error Resume Next,
	''' so an error in it is raised.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub
		With rrcd3
			.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While .EOF = False
				C_ProgettoTemp = .Fields("idprogettorendiconto").Value

				If .Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
					MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
					DataReg.Focus() : .Close() : Exit Sub
				End If
				.MoveNext()
			Loop
			.Close()
		End With

		If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		' Inizio and Fine start at 0 on each run and are shown in the closing message.
		Inizio = 0
		Fine = 0
		If IsNt(Descrizione.Text) Then Errore = True : Descrizione.Focus() : Exit Sub
		If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
		If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub

		On Error Resume Next
		On Error Resume Next
		Ridimensiona()
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		' From here the steps match Command7, except that SalvaSC and SalvaSA are left untouched.
		id_Progetto = 10000001

		If ControllaDate(DataReg.Text, DataReg.Text, Id_Progetto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate)
			DataReg.Focus()
		Else
			DataGrid1.Rows(0).Selected = True
			ProgressBar1.Visible = True
			sql = "select * from " & NomeTabella & " where not spunta = 0"

			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd0.EOF Then
				Close_rrcd()
				Prepara_inserimento()
			Else
				Do While Not rrcd0.EOF
					importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
					Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
					' Unlike Command7, rrcd4 is reopened for every ticked row, just before
					' Estingui.
					Tbloutput1 = "select * from partitadoppia where idtransazione =0"
					rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					Estingui(1, 1)
					' faccio avanzare la barra del programma
					If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
						PosizioneBarra += PassiBarra
					Else
						PosizioneBarra = 0
					End If
					ProgressBar1.Value = PosizioneBarra
					' *****************
					rrcd0.MoveNext()
				Loop
				Close_rrcd()
				' CreaQueryBilanci is not called on this path.
				P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
				Sede_Passaggio = 0
				' The message reports the Inizio and Fine values left after posting.
				MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)
				ProgressBar1.Visible = False
				Prepara_inserimento()    'pulisco la griglia di appoggio e il combo progetto
				Ridimensiona()
				CaricaChiusure()
			End If
		End If
	End Sub

	''' <summary>
	''' This follows the Command7 flow, but the user chooses whether to keep the administrative
	''' office. Each euro entry goes from IdSedeCompetenza to IdSedeAmm, with the fixed value 1001
	''' in place of the row's IdValuta.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		If IsNt(Descrizione.Text) Then Errore = True : Descrizione.Focus() : Exit Sub
		If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
		If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub
		If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
		If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub
		On Error Resume Next
		On Error Resume Next
		With rrcd3
			.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While .EOF = False
				C_ProgettoTemp = .Fields("idprogettorendiconto").Value

				If .Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then _
					MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp)) : DataReg.Focus() : .Close() : Exit Sub

				.MoveNext()
			Loop
			.Close()
		End With
		Ridimensiona()
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub

		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index

		id_Progetto = 10000001

		If ControllaDate(DataReg.Text, DataReg.Text, Id_Progetto, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate)
			DataReg.Focus()
		Else
			DataGrid1.Rows(0).Selected = True
			SalvaSC = True
			SalvaSA = False
			' The five language strings are assigned just before the S_Ask prompt is shown.
			' Answering Yes sets SalvaSA.
			ITA = "Conservo la sede Amministrativa?"
			ENG = "Should I keep Administrative office?"
			ESP = "Debo mantener la oficina Administrativa? "
			POR = "Devo manter escritório Administrativo? "
			FRA = "Gardez Bureau administratif?"
			If MsgBox(S_Ask, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then SalvaSA = True
			ProgressBar1.Visible = True
			sql = "select * from " & NomeTabella & " where not spunta = 0"

			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd0.EOF Then
				Close_rrcd()
				Prepara_inserimento()
			Else
				Tbloutput1 = "select * from partitadoppia where idtransazione =0"
				rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				Do While Not rrcd0.EOF
					importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
					Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
					' The second office argument comes from IdSedeAmm here, while Command7 passes
					' IdSedeCompetenza twice.
					If Euro <> 0 Then ChiudiAEuro(rrcd0.Fields("IdSedeCompetenza").Value, rrcd0.Fields("IdSedeAmm").Value, 1001)
					' faccio avanzare la barra del programma
					If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
						PosizioneBarra += PassiBarra
					Else
						PosizioneBarra = 0
					End If
					ProgressBar1.Value = PosizioneBarra
					' *****************
					rrcd0.MoveNext()
				Loop
				Close_rrcd()
				P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
				' CreaQueryBilanci runs after the series update and before the staging table is
				' cleared, as in Command7.
				CreaQueryBilanci()
				Sede_Passaggio = 0
				ProgressBar1.Visible = False
				Prepara_inserimento()    'pulisco la griglia di appoggio e il combo progetto
				Ridimensiona()
				CaricaChiusure()
			End If
		End If
	End Sub
End Class
