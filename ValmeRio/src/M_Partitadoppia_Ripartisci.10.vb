' Posts a split of double-entry rows and prefills the amount field of the form. For each source
' row in rrcd0, MemorizzaContabilità gets a transaction number iii and adds two rows to rrcd4 with
' the net euro amount on opposite sides: one on the transit account C_contoTransitorio and one on
' the source row's own account. It then writes iii back onto the source row and adds link rows to
' PartitaDoppiaRipartizioni and partitadoppiaCollegate. rrcd0 and rrcd4 must already be open when
' it is called, and Close_rrcd runs when the loop ends or after an error is shown. Importo_Enter
' requires both dates to be valid before an amount can be typed.
Imports VB = Microsoft.VisualBasic

Partial Friend Class M_Partitadoppia_Ripartisci
	Inherits System.Windows.Forms.Form


    Private Sub MemorizzaContabilità()
		Dim rstMaxtrans As New ADODB.Recordset
		Dim queEuro As Double
		While rrcd0.EOF = False
			' The net euro amount of the source row drives both posted rows, for example 100
			' deposits minus 250 withdrawals gives -150. When IsNt is True for it, the posting is
			' skipped, but the progress, write-back and link steps after End If still run for that
			' row.
			queEuro = rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value
			If IsNt(queEuro) = True Then
			Else
				On Error GoTo ERRORI
				' Called before AddNew so that iii holds the transaction number shared by both
				' rows of this pair and by the link records written below.
				Call ErrorHandling.AggiornaProgressivoPrimaNotaserie(iii)
				rrcd4.AddNew()

				rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
				rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value

				rrcd4.Fields("Description").Value = VB.Left(rrcd0.Fields("Description").Value, 60)

				rrcd4.Fields("idContatto").Value = 0

				' Which side gets the amount depends on whether AvereOrigine or DareOrigine is
				' filled. The second row repeats this choice with the sides swapped, so the pair
				' always balances.
				If IsNt(AvereOrigine.Text) = False Then
					If C_Valuta = 1001 Then
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = 0

						rrcd4.Fields("eurodepositi").Value = 0
						rrcd4.Fields("europrelievi").Value = queEuro
					Else
						' For any currency other than 1001, queEuro goes into the import columns
						' and both euro columns are recomputed by F_CambioInforEuro at DataReport
						' using ValutaOrigine. The zero column is converted too.
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = queEuro
						rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
						rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
					End If
				Else
					If IsNt(DareOrigine.Text) = False Then
						If C_Valuta = 1001 Then
							rrcd4.Fields("importodepositi").Value = 0
							rrcd4.Fields("importoprelievi").Value = 0

							rrcd4.Fields("eurodepositi").Value = queEuro
							rrcd4.Fields("europrelievi").Value = 0
						Else
							rrcd4.Fields("importodepositi").Value = queEuro
							rrcd4.Fields("importoprelievi").Value = 0
							rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
							rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
						End If
					End If
				End If

				' Negative amounts are moved to the opposite column as positive values. For
				' example, europrelievi = -150 becomes eurodepositi = 150 and europrelievi = 0.
				' The withdrawals column is tested first, so at most one swap happens per pair of
				' columns.
				If rrcd4.Fields("europrelievi").Value < 0 Then
					rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
					rrcd4.Fields("europrelievi").Value = 0
				End If
				If rrcd4.Fields("eurodepositi").Value < 0 Then
					rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
					rrcd4.Fields("eurodepositi").Value = 0
				End If

				If rrcd4.Fields("importoprelievi").Value < 0 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
					rrcd4.Fields("importoprelievi").Value = 0
				End If
				If rrcd4.Fields("importodepositi").Value < 0 Then
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
					rrcd4.Fields("importodepositi").Value = 0
				End If

				' The first row of the pair always books to the transit account, and IdGruppo and
				' idprogetto are then looked up from that account.
				rrcd4.Fields("idconto").Value = C_contoTransitorio


				rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


				rrcd4.Fields("IdValuta").Value = C_Valuta

				rrcd4.Fields("idsede").Value = Id_SedeGlobale


				rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

				rrcd4.Fields("numerotransazione").Value = iii
				rrcd4.Fields("Ref_Nr").Value = Nrmov.Text


				rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

				rrcd4.Fields("idprogettoadmin").Value = 0

				rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
				rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value

				' Until the Update below, errors skip the failing statement instead of jumping to
				' ERRORI, so a failing DValuta, AValuta or Badge assignment does not stop the posting.
				On Error Resume Next

				rrcd4.Fields("DValuta").Value = 0
				rrcd4.Fields("AValuta").Value = 0

				' For currency 1001, the import columns are made equal to the euro columns after
				' the sign swaps, so both column sets hold the same amounts.
				If rrcd4.Fields("IdValuta").Value = 1001 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
				End If

				rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
				rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

				On Error GoTo ERRORI
				' Saves the transit-account row before AddNew starts the counter-row on the same
				' recordset.
				rrcd4.Update()

				' The counter-row repeats the first row's fields but puts queEuro in the opposite
				' column. With AvereOrigine filled, currency 1001 and queEuro = -150, the transit
				' row ends with eurodepositi 150 and this row ends with europrelievi 150.
				rrcd4.AddNew()

				rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value


				rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value

				rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value

				rrcd4.Fields("Description").Value = VB.Left(rrcd0.Fields("Description").Value, 60)

				rrcd4.Fields("idContatto").Value = 0

				If IsNt(AvereOrigine.Text) = False Then
					If C_Valuta = 1001 Then
						rrcd4.Fields("importodepositi").Value = 0
						rrcd4.Fields("importoprelievi").Value = 0

						rrcd4.Fields("eurodepositi").Value = queEuro
						rrcd4.Fields("europrelievi").Value = 0
					Else
						rrcd4.Fields("importodepositi").Value = queEuro
						rrcd4.Fields("importoprelievi").Value = 0
						rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
						rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
					End If
				Else
					If IsNt(DareOrigine.Text) = False Then
						If C_Valuta = 1001 Then
							rrcd4.Fields("importodepositi").Value = 0
							rrcd4.Fields("importoprelievi").Value = 0

							rrcd4.Fields("eurodepositi").Value = 0
							rrcd4.Fields("europrelievi").Value = queEuro
						Else
							rrcd4.Fields("importodepositi").Value = 0
							rrcd4.Fields("importoprelievi").Value = queEuro
							rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
							rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)
						End If
					End If
				End If


				If rrcd4.Fields("europrelievi").Value < 0 Then
					rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
					rrcd4.Fields("europrelievi").Value = 0
				End If
				If rrcd4.Fields("eurodepositi").Value < 0 Then
					rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
					rrcd4.Fields("eurodepositi").Value = 0
				End If

				If rrcd4.Fields("importoprelievi").Value < 0 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
					rrcd4.Fields("importoprelievi").Value = 0
				End If
				If rrcd4.Fields("importodepositi").Value < 0 Then
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
					rrcd4.Fields("importodepositi").Value = 0
				End If

				' Unlike the first row, this one books to the source row's own account and copies
				' its idprogettoadmin.
				rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

				rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

				rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                rrcd4.Fields("IdValuta").Value = C_Valuta

				rrcd4.Fields("idsede").Value = Id_SedeGlobale
				rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
				rrcd4.Fields("idContatto").Value = 0


				rrcd4.Fields("numerotransazione").Value = iii
				rrcd4.Fields("Ref_Nr").Value = Nrmov.Text



				rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

				rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value


				On Error Resume Next
				' Badge is copied only for accounts where F_UsaBadge is True. Any error here is
				' ignored under Resume Next.
				If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
					rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
				End If

				On Error Resume Next
				rrcd4.Fields("DValuta").Value = 0
				rrcd4.Fields("AValuta").Value = 0

				If rrcd4.Fields("IdValuta").Value = 1001 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
				End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

				On Error GoTo ERRORI
				rrcd4.Update()
			End If


			' Advances the position by Passi only while the result stays below the bar's Maximum,
			' so the value assigned to the progress bar never exceeds it.
			If Passi + Absolute_Positione < ProgressBar1.Maximum Then Absolute_Positione = Passi + CDec(Absolute_Positione)

			ProgressBar1.Value = CInt(Absolute_Positione)

			' Stores the new transaction number on the source row. It is saved by rrcd0.Update
			' before moving to the next row.
			rrcd0.Fields("numerotransazione").Value = iii

			With rstMaxtrans
				' Looks for an existing link between transaction iii at this site and the split
				' origin N_transizioneRipartita at Sede_PassaggioRipartita. The numeric values are
				' concatenated directly into the query.
				sql = " Select * from  PartitaDoppiaRipartizioni"
				sql = sql & vbCrLf & " where "
				sql = sql & vbCrLf & " numerotransazione = " & iii
				sql = sql & vbCrLf & " and idsede =" & Id_SedeGlobale
				sql = sql & vbCrLf & " and NumeroTransazioneOrigine = " & N_transizioneRipartita

				sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

				' The link row is added only when none exists, so repeated postings of the same
				' pair do not duplicate it.
				If .EOF = True Then
					.AddNew()
					.Fields("numerotransazione").Value = iii
					.Fields("idsede").Value = Id_SedeGlobale
					.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
					.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
					.Update()
				End If

				.Close()
			End With

			With rrcd3
				' Every processed row adds one partitadoppiaCollegate record with the form name
				' (at most 100 characters), N_Origine in numerotransazione and iii in
				' numerotransazione1. The other two number columns are left at 0.
				sql = "select * from partitadoppiaCollegate"
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

				.AddNew()
				.Fields("Form").Value = VB.Left(Me.Name, 100)
				.Fields("numerotransazione").Value = 0
				.Fields("numerotransazione1").Value = 0
				.Fields("numerotransazione2").Value = 0
				.Fields("numerotransazione3").Value = 0

				If IsNt(N_Origine) = False Then .Fields("numerotransazione").Value = N_Origine
				If IsNt(iii) = False Then .Fields("numerotransazione1").Value = iii
				.Fields("idsede").Value = Id_SedeGlobale
				.Update()
				.Close()
			End With

			rrcd0.Update()

			rrcd0.MoveNext()
		End While
USCITA:
		' Reached both after the last source row and, through Resume, after an error message, so
		' the recordsets are closed on either path.
		Call Close_rrcd()
		Exit Sub
' Shows the error, then leaves through USCITA.
ERRORI:
        ' Any error after the first On Error GoTo shows its number and text and ends the posting.
        ' Rows already saved stay saved.
        MsgBox(Err.Number & " " & Err.Description)
        Resume USCITA
		Resume USCITA
		Command1_Click(Command1, New System.EventArgs())
    End Sub

	Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter

		' Focus is sent back to the first field that does not hold a valid date, and the amount is
		' left unchanged.
		If IsDate(Data.Text) = False Then Data.Focus() : Exit Sub
		If IsDate(Data_report.Text) = False Then Data_report.Focus() : Exit Sub
		' Only when Importo is empty (IsNt True) and saldoeuro is not, the field is prefilled with
		' the balance negated to two decimals. For example, a saldoeuro of 120.5 gives -120.50 in
		' the current number format.
		If IsNt(saldoeuro.Text) = False And IsNt(Importo.Text) Then Importo.Text = FormatNumber((CDbl(saldoeuro.Text) + 0) * -1, 2)

		' Selects the whole text, so typing replaces the prefilled amount.
		With Importo
			.Select(0, Len(.Text))
		End With
	End Sub
End Class
