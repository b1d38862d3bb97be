' Closes accruals and deferrals at period end, working on a database table whose name is held in
' NomeTabellaRR. Button8 empties that table and fills the contact and account pickers. The three
' option buttons each call Button9_Click and then delete the rows that don't fit the chosen filter
' against DataFine. Button7 checks the inputs and posts each ticked row through RegistraRR,
' removing rows as it goes. Button6 copies the grid into Excel. Statements are built in the shared
' sql variable and run on the shared cn connection.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Office.Interop
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	Private Sub RadioB1_Click(sender As Object, e As EventArgs) Handles RadioB1.Click
		' Under On Error Resume Next a failing statement is skipped, so RidimensionaRR still runs.
		On Error Resume Next
		If RadioB1.Checked = True Then
			Button9_Click(sender, e)
			'progetti aperti
			sql = "DELETE FROM  " & NomeTabellaRR
			sql = sql & vbCrLf & "  WHERE"
			' Keeps only rows that end after the date and have a ReportRateo that is not negative.
			' A row with DataFine on or before the date, or with a negative ReportRateo, is
			' removed.
			sql = sql & vbCrLf & "  DataFine <=" & StringaData(DataFine.Text)
			sql = sql & vbCrLf & "  OR ReportRateo <0"
			cn.Execute(sql)
		End If
		RidimensionaRR()
	End Sub
	Private Sub RadioB2_Click(sender As Object, e As EventArgs) Handles RadioB2.Click
		On Error Resume Next
		If RadioB2.Checked = True Then
			Button9_Click(sender, e)
			'over spent
			sql = "DELETE FROM  " & NomeTabellaRR
			' Removes rows ending on or before the date whose ReportRateo is zero or positive.
			' What stays is rows with a negative ReportRateo, or rows ending after the date. Under
			' SQL null logic, a row with a null ReportRateo fails NOT ReportRateo <0 and is kept.
			sql = sql & vbCrLf & " WHERE NOT ReportRateo <0"
			sql = sql & vbCrLf & " AND DataFine <=" & StringaData(DataFine.Text)
			cn.Execute(sql)
		End If
		RidimensionaRR()
	End Sub

	Private Sub RadioB3_Click(sender As Object, e As EventArgs) Handles RadioB3.Click
		On Error Resume Next
		If RadioB3.Checked = True Then
			Button9_Click(sender, e)
			'un spent
			sql = "DELETE FROM  " & NomeTabellaRR
			sql = sql & vbCrLf & "  WHERE"
			sql = sql & vbCrLf & "  DataFine <=" & StringaData(DataFine.Text)
			' The two deletes together leave only rows ending on or before the date with a
			' positive ReportRateo.
			sql = sql & vbCrLf & "  AND NOT ReportRateo >0"
			cn.Execute(sql)
			sql = "DELETE FROM  " & NomeTabellaRR
			sql = sql & vbCrLf & "  WHERE"
			sql = sql & vbCrLf & "  DataFine >" & StringaData(DataFine.Text)
			cn.Execute(sql)
		End If
		RidimensionaRR()
	End Sub

	Private Sub RadioB4_Click(sender As Object, e As EventArgs) Handles RadioB4.Click
		' Only calls Button9_Click, with no delete and no RidimensionaRR.
		Button9_Click(sender, e)
	End Sub

	Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
		C_ContoRiscP = 0
		Id_Progetto = 0
		Id_Valuta = 0
		C_contattoRR = 0
		DataCombo2.Text = ""
		RadioB1.Checked = False
		RadioB2.Checked = False
		RadioB3.Checked = False
		' No WHERE clause, so every row of the working table is removed.
		sql = "DELETE FROM  " & NomeTabellaRR
		cn.Execute(sql)
		RidimensionaRR()
		sql = "SELECT  "
		sql = sql & vbCrLf & "IdContatto"
		sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
		sql = sql & vbCrLf & "From contatti "
		' Contacts whose IdTipoAnagrafica is 2, 3, 4, 7 or any value from 9 to 19 are left out of
		' the picker.
		sql = sql & vbCrLf & " WHERE NOT (IdTipoAnagrafica = 7"
		sql = sql & vbCrLf & "            OR IdTipoAnagrafica = 2"
		sql = sql & vbCrLf & "            OR IdTipoAnagrafica = 3"
		sql = sql & vbCrLf & "            OR IdTipoAnagrafica = 4"
		sql = sql & vbCrLf & "            OR IdTipoAnagrafica between 9 and 19 )"
		sql = sql & vbCrLf & "ORDER BY "
		sql = sql & vbCrLf & "NomeSocietà + ' ' + Badge"
		CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")
		DataCombo2.Text = ""
		On Error Resume Next
		' C_contattoRR was just set to 0, so this looks up the name for id 0. The resume-on-error
		' from the line above also covers the account query below.
		DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_contattoRR)
		sql = "Select idconto, ContoReport + ' ' + NomeConto as NomeConto from conti"
		' Only accounts of project 10000001 in mastro 2, or in mastro 3 outside groups starting
		' with C.IV, minus the accounts returned by the functions below.
		sql = sql & vbCrLf & " where (idprogetto = 10000001) "
		sql = sql & vbCrLf & " and (( idmastro = 2)   OR (idmastro =3 and not IdGruppi like 'C.IV%'))"
		sql = sql & vbCrLf & " and NOT ("
		sql = sql & vbCrLf & "      IDConto =  " & F_ContoInvii()
		sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfersDaLoco()
		sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfers()
		sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoPrestitiAProgetti()
		sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoTransfersDaLoco()
		sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiDaloco()
		sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiTraloco()
		sql = sql & vbCrLf & "       OR IDConto =  " & Id_ContoIntroiti()
		sql = sql & vbCrLf & "      ) "
		' Also drops any account linked in tipoanagrafica to the same type codes that are excluded
		' for contacts.
		sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica "
		sql = sql & vbCrLf & "                  where idconto = Conti.idconto"
		sql = sql & vbCrLf & "                  AND (IdTipoAnagrafica = 7"
		sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 2"
		sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 3"
		sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 4"
		sql = sql & vbCrLf & "                  OR IdTipoAnagrafica between 9 and 19"
		sql = sql & vbCrLf & "                  ))"
		sql = sql & vbCrLf & " ORDER BY NomeConto"
		CaricaCB3(CBRiscP, sql, "Nomeconto", "idconto")
		CBRiscP.Text = CaricaValore("Conti", "NomeConto", "idConto", C_ContoRiscP)

	End Sub

	Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
		Dim NomeFilexls As String

		DataGridRisc.Visible = True
		If DataGridRisc Is Nothing Then
			Exit Sub
		Else
			' Opens the ExpForm workbook from the temp folder; the grid reaches the sheet through
			' the clipboard and a paste at A1.
			GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
			MyXl.Application.Visible = True
			FocusSheet("ExpForm")
			DataGridRisc.SelectAll()

			Clipboard.SetDataObject(DataGridRisc.GetClipboardContent)
			xlSheet.Range("A1").Activate()
			xlSheet.Paste()
			xlSheet.Cells.Select()
			xlSheet.Cells.RowHeight = 14.4
			xlSheet.Cells.EntireColumn.AutoFit()
			xlSheet.Cells.EntireRow.AutoFit()
			xlSheet.Columns("A:A").Select

			' Deletes the first pasted column and shifts the rest left.
			MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
			NomeFilexls = "RateiRisconti_"
			' Each non-empty picker adds "_" plus its text. For example, project P1 and site S2
			' give RateiRisconti__P1_S2, with two underscores because the prefix already ends in
			' one.
			If IsNt(DcProgettoL.Text) = False Then
				NomeFilexls = NomeFilexls & "_" & DcProgettoL.Text
			End If
			If IsNt(DCSede.Text) = False Then
				NomeFilexls = NomeFilexls & "_" & DCSede.Text
			End If
			SalvaXls(NomeFilexls)

		End If

	End Sub

	Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
		' Checks run in order and stop at the first failure, moving focus to the control that
		' needs input.
		If IsNt(DataTransazione.Text) = True Then
			DataTransazione.Focus()
			Exit Sub
		End If
		If IsNt(DataInizio.Text) = True Then
			DataInizio.Focus()
			Exit Sub
		End If
		If IsNt(DataFine.Text) = True Then
			DataFine.Focus()
			Exit Sub
		End If

		If IsNt(C_Progetto) = True And IsNt(C_Sede) = True Then
			DcProgettoL.Focus()
			Exit Sub
		End If
		' The transaction date is passed as both ends of the range, with project 10000001 and the
		' global site.
		If ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 10000001, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
			DataTransazione.Focus()
			Exit Sub
		End If
		If IsNt(C_ContoRiscP) = True Then
			MsgBox(S_MancaConto, MsgBoxStyle.YesNoCancel + MsgBoxStyle.Critical)
			CBRiscP.Focus()
			Exit Sub
		End If

		If RadioB1.Checked = False And RadioB2.Checked = False And RadioB3.Checked = False Then
			MsgBox("Scegli un'opzione tra Progetti Aperti, Over-Spent oppure Un-spent......")
			Exit Sub
		End If

		' A contact, or a badge, is required only when the chosen account's flags ask for it.
		If F_UsaContatto(C_ContoRiscP) = True Then
			If IsNt(C_contattoRR) = True Then
				DataCombo2.Focus()
				Exit Sub
			End If
		End If
		If F_UsaBadge(C_ContoRiscP) = True Then
			If IsNt(N_Badge) = True Then
				DataCombo2.Focus()
				Exit Sub
			End If
		End If

		Dim PostingFallito As Boolean
		On Error Resume Next
		iii = 0
		Inizio = 0
		Fine = 0

		'TransRR 1
		N_TransRR1 = 0
		If ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 10000001, Id_SedeGlobale) = False Then
				Exit Sub
			End If

			ProgressBar1.Visible = True

			' Only ticked rows (Spunta = 1) are posted, grouped by IdProgetto.
			sql = "select * from " & NomeTabellaRR & " where Spunta = 1 "
			sql = sql & " order by IdProgetto"

		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF Then
			rrcd0.Close()
				Exit Sub
			End If
			' The move to the last row makes RecordCount reliable on the keyset cursor before the
			' bar step is worked out.
			rrcd0.MoveLast()

			' For example, a Maximum of 100 and 8 rows gives a step of 12.5. Once the next step
			' would reach Maximum, the bar wraps back to 0.
			PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
			ProgressBar1.Visible = True


			PosizioneBarra = 0
			rrcd0.MoveFirst()


			Do Until rrcd0.EOF
				PostingFallito = False

				C_valuta1 = rrcd0.Fields("IdValuta").Value
				' Both C_Comp and C_Amm take IdSedeCompetenza.
				C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
				C_Amm = rrcd0.Fields("IdSedeCompetenza").Value
				If IsNt(rrcd0.Fields("IdContoProventi").Value) = True Then
					GoTo SaltaRecordTrovato
				End If
				If IsNt(rrcd0.Fields("ReportRateo").Value) = True And IsNt(rrcd0.Fields("Rateo").Value) = True Then
					GoTo SaltaRecordTrovato
				End If

				' The two amounts are placed in shared variables before RegistraRR is called.
				Importo = rrcd0.Fields("ReportRateo").Value
				Euro = rrcd0.Fields("Rateo").Value
				'registrazione 2  da rateo a chiusura RR
				Err.Clear()
				Call RegistraRR(C_Comp, RadioB2, RadioB3)
				PostingFallito = (Err.Number <> 0)
SaltaRecordTrovato:


				If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
					PosizioneBarra = PosizioneBarra + PassiBarra
				Else
					PosizioneBarra = 0
				End If
				ProgressBar1.Value = PosizioneBarra
				' Every visited row is deleted from the table, including rows skipped for a
				' missing IdContoProventi or missing amounts, except a row whose posting failed. Under
				' On Error Resume Next, that error does not stop the loop.
				If Not PostingFallito Then rrcd0.Delete()
				rrcd0.MoveNext()
			Loop
			ProgressBar1.Visible = False
			rrcd0.Close()
			' Shows the counts N_TransRR1 and N_TransRR2; only N_TransRR1 is reset at the start of
			' this handler.
			MsgBox(S_InfoRegTra() & N_TransRR1 & S_InfoAnd() & N_TransRR2)
			Sede_Passaggio = 0
			ProgressBar1.Visible = False

		' Reloads the table and then refreshes the layout and totals to match the deleted rows.
		CaricaChiusureRR()
		RidimensionaRR()
		CalcolaTotaliRR()
		Cursor = System.Windows.Forms.Cursors.Default


	End Sub

	Private Sub DescrRisc_Enter(eventSender As Object, eventArgs As EventArgs) Handles DescrRisc.Enter
		With DescrRisc
			' Selects all text on entry, so typing replaces the existing description.
			DescrRisc.Select(0, Len(DescrRisc.Text))
		End With
	End Sub



	Private Sub DescrRisc_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DescrRisc.KeyPress
		Dim keyascii As Short = Asc(e.KeyChar)
		' The Enter key (code 13) is swallowed and focus moves to Button9.
		If keyascii = 13 Then e.Handled = True : Button9.Focus()

	End Sub



End Class
