' Three button handlers post closing entries for the rows ticked in the table named by
' NomeTabellaCPO (spunta not 0), and a key handler stores edits made in the grid. Each button
' handler asks for confirmation, then checks the selection, the description and both date boxes,
' and zeroes Inizio and Fine. It then walks the ticked rows with rrcd0, works out net amounts and
' passes them to ChiudiAEuro or Estingui while a progress bar advances. Afterwards the Inizio–Fine
' range is shown, Close_rrcd runs, the range goes to P_AggiornaLocoSerie and CaricaChiusureCPONEW
' is called.
Imports ADODB
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	Private Sub ButCPO12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO12.Click
		If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		' The handler stops only when project, sede and account are all unset; any one of them
		' being set is enough to go on.
		If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) Then
			Errore = True
			MsgBox(S_SelProj)
			Exit Sub
		End If

		If IsNt(DescrizioneCPO.Text) Then DescrizioneCPO.Focus() : Exit Sub
		If IsNt(DataTransazione.Text) Then DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
		If Not IsDate(DataTransazione.Text) Then DataTransazione.Focus() : Errore = True : MsgBox(S_WrongDate) : Exit Sub
		If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
			Errore = True
			MsgBox(S_WrongDate)
			DataFine.Focus()
			Exit Sub
		End If

		' The transaction date is checked together with DataFine here, unlike the other two
		' handlers, which pass the transaction date twice.
		Dim CorrettoCPO As Boolean = ControllaDate(CDate(DataTransazione.Text), CDate(DataFine.Text), 0, 0)
		If Not CorrettoCPO Then Errore = True : DataFine.Focus() : Exit Sub

		' For project 10000001 a sede is required, so the handler returns with focus on the sede
		' selector instead.
		If IsNt(C_Sede) And (C_Progetto = 10000001) Then
			DCSede.Focus()
			Exit Sub
		End If
		Inizio = 0
		Fine = 0
		ProgressBar1.Visible = True

		sql = "select * from " & NomeTabellaCPO & " where not spunta = 0"

		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rrcd0.EOF = False Then
			ProgressBar1.Visible = True
			PassiBarra = 0
			PosizioneBarra = 0

			rrcd0.MoveLast()
			' Step per row is the bar maximum divided by the row count; for example, a maximum of
			' 100 and 4 rows gives a step of 25. MoveLast comes first so that RecordCount covers
			' the whole keyset before MoveFirst rewinds.
			PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount()

			rrcd0.MoveFirst()
		End If

		Do Until rrcd0.EOF ' For each record
			' From here on, a failing statement moves on to the next one. A row whose balances
			' cannot be read is reported and not posted; the loop goes on.
			On Error Resume Next
			' Clearing here drops any error left by the previous row's posting, so the check below
			' reflects only this row's reads.
			Err.Clear()

			' Net values are withdrawals minus deposits; for example, 150 withdrawn and 100
			' deposited gives 50, and a negative result means deposits exceed withdrawals.
			Importo = rrcd0("ImportoPrelievi").Value - rrcd0("ImportoDepositi").Value
			Euro = rrcd0("EuroPrelievi").Value - rrcd0("EuroDepositi").Value
			DValuta = rrcd0("AValuta").Value - rrcd0("DValuta").Value
			If Err.Number <> 0 Then Errore = True : MsgBox(Err.Description) : Err.Clear() : Euro = 0

			nr_recordCPO = 0
			Dim SedeAggiorna As Double
			Dim ValutaAggiorna As Double

			' Only rows with a non-zero euro balance whose competence sede differs from the
			' administrative sede are posted; all other rows just advance the bar.
			If (Not Euro = 0) And (Not rrcd0("IdSedeCompetenza").Value = rrcd0("IdSedeAmm").Value) Then
				If Not rrcd0("IdSedeCompetenza").Value = rrcd0("IdSedeAmm").Value Then
					SedeAggiorna = rrcd0("IdSedeCompetenza").Value
					ValutaAggiorna = rrcd0("IdValuta").Value

					Tbloutput1 = "select * from partitadoppia where idtransazione =0"
					rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					' The competence sede is passed as both sede arguments, with the row's own
					' currency. nr_recordCPO is zeroed for each row, and Inizio and Fine are
					' zeroed before the loop; after the loop these are what gets displayed and
					' passed on.
					ChiudiAEuro(SedeAggiorna, SedeAggiorna, ValutaAggiorna, Importo, Euro, DValuta, CDate(DataFine.Text), CDate(DataTransazione.Text), DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState, Inizio,
										 Fine)

					Nr_RecordTCPO.Text = nr_recordCPO

				End If
			End If


			' With step 25 and maximum 100, positions go 25, 50, 75; the next step would reach
			' 100, so the bar wraps to 0 instead of exceeding the maximum.
			If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
				PosizioneBarra = PosizioneBarra + PassiBarra
			Else
				PosizioneBarra = 0
			End If
			ProgressBar1.Value = PosizioneBarra
			rrcd0.MoveNext()
		Loop
		MsgBox("Numeri di registrazione da " & CStr(Inizio) & " a " & CStr(Fine))
		ProgressBar1.Visible = False
		Close_rrcd()

		' The registration range collected over all rows is passed on only after Close_rrcd has
		' run.
		P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)

		ProgressBar1.Visible = False


		CaricaChiusureCPONEW()

	End Sub


	Private Sub ButCPO11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO11.Click
		If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) Then
			Errore = True
			MsgBox(S_SelProj)
			Exit Sub
		End If

		If IsNt(DescrizioneCPO.Text) Then DescrizioneCPO.Focus() : Exit Sub
		If IsNt(DataTransazione.Text) Then DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
		If Not IsDate(DataTransazione.Text) Then DataTransazione.Focus() : Errore = True : MsgBox(S_WrongDate) : Exit Sub
		If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
			Errore = True
			MsgBox(S_WrongDate)
			DataFine.Focus()
			Exit Sub
		End If

		' The transaction date is passed twice, so only that date is checked; DataFine must still
		' be a valid date because it is handed to ChiudiAEuro.
		Dim CorrettoCPO As Boolean = ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 0, 0)
		If Not CorrettoCPO Then Errore = True : DataFine.Focus() : Exit Sub

		If IsNt(C_Sede) And (C_Progetto = 10000001) Then
			DCSede.Focus()
			Exit Sub
		End If
		Inizio = 0
		Fine = 0

		sql = "select * from " & NomeTabellaCPO & " where not spunta = 0"

		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rrcd0.EOF = False Then
			ProgressBar1.Visible = True
			PassiBarra = 0
			PosizioneBarra = 0

			rrcd0.MoveLast()
			PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount()

			rrcd0.MoveFirst()
		End If
		Tbloutput1 = "select * from partitadoppia where idtransazione =0"


		rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		Do Until rrcd0.EOF ' For each record
			On Error Resume Next

			Importo = rrcd0("ImportoPrelievi").Value - rrcd0("ImportoDepositi").Value
			Euro = rrcd0("EuroPrelievi").Value - rrcd0("EuroDepositi").Value
			DValuta = rrcd0("AValuta").Value - rrcd0("DValuta").Value

			nr_recordCPO = 0
			Dim SedeAggiorna As Double

			If Not Euro = 0 Then
				' A row is posted when its sedi differ or its currency is not 1001. For example,
				' equal sedi with currency 1001 are skipped, while equal sedi with any other
				' currency are posted.
				If (Not rrcd0("IdSedeCompetenza").Value = rrcd0("IdSedeAmm").Value) Or (Not rrcd0("IdValuta").Value = 1001) Then
					SedeAggiorna = rrcd0("IdSedeCompetenza").Value

					Tbloutput1 = "select * from partitadoppia where idtransazione =0"
					rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					' The currency argument is fixed at 1001 here, not the row's IdValuta.
					ChiudiAEuro(SedeAggiorna, SedeAggiorna, 1001, Importo, Euro, DValuta, CDate(DataFine.Text), CDate(DataTransazione.Text), DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState, Inizio,
										 Fine)

					Nr_RecordTCPO.Text = nr_recordCPO

				End If
			End If


			If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
				PosizioneBarra = PosizioneBarra + PassiBarra
			Else
				PosizioneBarra = 0
			End If
			ProgressBar1.Value = PosizioneBarra
			rrcd0.MoveNext()
		Loop
		MsgBox("Numeri di registrazione da " & CStr(Inizio) & " a " & CStr(Fine))
		ProgressBar1.Visible = False
		Close_rrcd()

		P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)

		ProgressBar1.Visible = False


		CaricaChiusureCPONEW()

	End Sub

	Private Sub ButCPO10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO10.Click
		If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) Then
			Errore = True
			MsgBox(S_SelProj)
			Exit Sub
		End If

		If IsNt(DescrizioneCPO.Text) Then DescrizioneCPO.Focus() : Exit Sub
		If IsNt(DataTransazione.Text) Then DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
		If Not IsDate(DataTransazione.Text) Then DataTransazione.Focus() : Errore = True : MsgBox(S_WrongDate) : Exit Sub
		If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
			Errore = True
			MsgBox(S_WrongDate)
			DataFine.Focus()
			Exit Sub
		End If

		Dim Correttoamm As Boolean = ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 0, 0)
		If Not Correttoamm Then Errore = True : DataFine.Focus() : Exit Sub

		If IsNt(C_Sede) And (C_Progetto = 10000001) Then
			DCSede.Focus()
			Exit Sub
		End If

		Inizio = 0
		Fine = 0

		sql = "select * from " & NomeTabellaCPO & " where not spunta = 0"

		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		' With no ticked rows, the recordset is closed and Prepara_inserimentoCPO runs; no
		' posting, message, range update or reload happens.
		If rrcd0.EOF Then
			rrcd0.Close()
			Prepara_inserimentoCPO()
		Else
			If rrcd0.EOF = False Then
				ProgressBar1.Visible = True
				PassiBarra = 0
				PosizioneBarra = 0

				rrcd0.MoveLast()
				PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount()

				rrcd0.MoveFirst()
			End If

			Do Until rrcd0.EOF ' For each record
				On Error Resume Next

				Importo = rrcd0("ImportoPrelievi").Value - rrcd0("ImportoDepositi").Value
				Euro = rrcd0("EuroPrelievi").Value - rrcd0("EuroDepositi").Value
				DValuta = rrcd0("AValuta").Value - rrcd0("DValuta").Value

				nr_recordCPO = 0


				' Rows of project 10000001 are skipped, but they still advance the progress bar.
				If Not rrcd0("idprogettorendiconto").Value = 10000001 Then
					Dim SedeCompetenza As Double = rrcd0("IdSedeCompetenza").Value
					Dim SedeAmm As Double = rrcd0("IdSedeAmm").Value
					Tbloutput1 = "select * from partitadoppia where idtransazione =0"
					rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
					If IsNt(Euro) = False Then
						' Estingui takes the competence and administrative sede separately and no
						' currency argument.
						Estingui(SedeCompetenza, SedeAmm, Importo, Euro, DValuta, CDate(DataFine.Text), CDate(DataTransazione.Text), DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState,
											Inizio,
											Fine)
					End If
					' The count box is refreshed even when Estingui was not called, in which case
					' it shows the reset value 0.
					Nr_RecordTCPO.Text = nr_recordCPO

				End If

				If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
					PosizioneBarra = PosizioneBarra + PassiBarra
				Else
					PosizioneBarra = 0
				End If
				ProgressBar1.Value = PosizioneBarra
				rrcd0.MoveNext()
			Loop
			Close_rrcd()

			P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)

			' Here the range is reported after P_AggiornaLocoSerie has run, which is the reverse
			' order of the other two handlers.
			MsgBox(S_InfoRegTra & CStr(Inizio) & S_InfoAnd & CStr(Fine))


			' Sede_Passaggio is reset only by this handler.
			Sede_Passaggio = 0
			ProgressBar1.Visible = False
			CaricaChiusureCPONEW()

		End If


	End Sub
	Private Sub TextBox1CPO_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1CPO.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Only Enter (13) and Tab (9) commit the edit; other keys fall through untouched.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Marking the key as handled stops the text box from processing Enter or Tab itself.
			e.Handled = True


			If IsNumeric(TextBox1CPO.Text) Then
				Dim vv As String = TextBox1CPO.Text
				ControllaVirgola(vv)
				' The text box shows the value with two decimals, while the grid cell receives vv
				' as ControllaVirgola left it.
				TextBox1CPO.Text = FormatNumber(vv, 2)
				DataGridCPO.Rows(y).Cells(x).Value = vv
				' The target cell coordinates are cleared after use, so the next edit must set x
				' and y again.
				x = 0
				y = 0
				With TextBox1CPO
					.Text = "0"
					.Visible = False
				End With
				Label43.Visible = False
				Exit Sub
			End If
			' A non-numeric entry is discarded; instead, the current grid amounts are written back
			' to the table, and any failing statement is skipped.
			On Error Resume Next
			' The record is located through grid row y, while the four amounts below are copied
			' from the grid's current row.
			TblInput = "SELECT * from " & NomeTabellaCPO & " where idtransazione  = " & DataGridCPO.Rows(y).Cells("IdTransazione").Value
			With rrcd1
				.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If rrcd1.EOF() = False Then
					.Fields("importodepositi").Value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("importodepositi").Value
					.Fields("importoprelievi").Value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("importoprelievi").Value
					.Fields("eurodepositi").Value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("eurodepositi").Value
					.Fields("europrelievi").Value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("europrelievi").Value
					Cn_rrcd1Update(rrcd1)
				End If
				' The recordset is closed whether or not a matching record was found.
				.Close()
			End With

			With TextBox1CPO
				.Text = "0"
				.Visible = False
			End With
			Label43.Visible = False
			Exit Sub
		End If
	End Sub
End Class
