' Loads and saves the Irpef lines of one pay slip through a scratch table that belongs to the
' workstation. CaricaIrpefTemp rebuilds that table from the bustepagairpef rows of Id_Busta, shows
' the first eight lines in the DCIrpef and ImpIrpef controls, and pads the table to eight rows.
' MemorizzaIrpef then writes the rows that have a nonzero account back to bustepagairpef. The
' scratch IdBusta column holds the permanent row's IdAutonumber, and that link is what the save
' step uses to find the row again. So CaricaIrpefTemp must run first for the same slip, and both
' methods share the form's rrcd0, rrcd1, cn and sql.
Imports ADODB
Partial Class Gestionebustepagadipendenti_14
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Errors are skipped throughout, so a step that fails leaves the controls as the earlier lines
	''' set them.
	''' </summary>
	Private Sub CaricaIrpefTemp()
		On Error Resume Next

		' Each slot's account id starts at 0, so a slot with no matching row keeps account 0 and
		' whatever label CaricaValore returns for id 0.
		ArrContoIrpef0 = 0
		ArrContoIrpef1 = 0
		ArrContoIrpef2 = 0
		ArrContoIrpef3 = 0
		ArrContoIrpef4 = 0
		ArrContoIrpef5 = 0
		ArrContoIrpef6 = 0
		ArrContoIrpef7 = 0

		DCIrpef0.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef0)
		DCIrpef1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef1)
		DCIrpef2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef2)
		DCIrpef3.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef3)
		DCIrpef4.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef4)
		DCIrpef5.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef5)
		DCIrpef6.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef6)
		DCIrpef7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef7)

		IrpefNetta.Text = "0,00"
		ImpIrpef7.Text = "0,00"
		ImpIrpef6.Text = "0,00"
		ImpIrpef5.Text = "0,00"
		ImpIrpef4.Text = "0,00"
		ImpIrpef3.Text = "0,00"
		ImpIrpef2.Text = "0,00"
		ImpIrpef1.Text = "0,00"
		ImpIrpef0.Text = "0,00"

		On Error Resume Next
		' When the table does not exist yet, the drop fails and On Error Resume Next skips the
		' error. Appending NomePc gives each workstation its own table.
		sql = "drop TABLE BustePagaIrpef" & NomePc
		EseguiSqlComm(sql)


		sql = "CREATE TABLE BustePagaIrpef" & NomePc
		sql = sql & vbCrLf & " ("
		sql = sql & vbCrLf & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
		sql = sql & vbCrLf & " idbusta int NULL ,"
		sql = sql & vbCrLf & " idConto int not NULL default 0,"
		sql = sql & vbCrLf & " ImportoDare decimal(18,2) not NULL default 0,"
		sql = sql & vbCrLf & " ImportoAvere decimal(18,2) not NULL default 0,"
		sql = sql & vbCrLf & " Comodoautonumbersede int  NULL,"
		sql = sql & vbCrLf & " idsedelocale int  NULL "
		sql = sql & vbCrLf & " ) "
		EseguiSqlComm(sql)

		' Ordering by IdAutonumber makes slots 0 to 7 follow the order in which the rows were
		' inserted.
		sql = "Select * from bustepagairpef where idbusta=" & Id_Busta & " order by idautonumber"
		rrcd0.Open("BustePagaIrpef" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' i starts at -1 so the first row lands in slot 0. Rows after the eighth match no Case and
		' are only copied into the scratch table.
		i = -1

		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While Not .EOF
				i = i + 1
				Select Case i
					Case 0
						DCIrpef0.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						' The amount shown is credit minus debit: ImportoAvere 150 and ImportoDare
						' 40 give 110 with two decimals.
						ImpIrpef0.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef0 = .Fields("idconto").Value
					Case 1
						DCIrpef1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef1.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef1 = .Fields("idconto").Value
					Case 2
						DCIrpef2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef2.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef2 = .Fields("idconto").Value
					Case 3
						DCIrpef3.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef3.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef3 = .Fields("idconto").Value
					Case 4
						DCIrpef4.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef4.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef4 = .Fields("idconto").Value
					Case 5
						DCIrpef5.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef5.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef5 = .Fields("idconto").Value
					Case 6
						DCIrpef6.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef6.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef6 = .Fields("idconto").Value
					Case 7
						DCIrpef7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", .Fields("idconto").Value)
						ImpIrpef7.Text = FormatNumber(.Fields("ImportoAvere").Value - .Fields("ImportoDare").Value, 2)
						ArrContoIrpef7 = .Fields("idconto").Value
				End Select
				rrcd0.AddNew()
				' IdBusta here receives the source row's IdAutonumber, not the slip id.
				' MemorizzaIrpef relies on it to locate that row again.
				rrcd0.Fields("IdBusta").Value = .Fields("IdAutonumber").Value
				rrcd0.Fields("idconto").Value = .Fields("idconto").Value
				rrcd0.Fields("ImportoDare").Value = .Fields("ImportoDare").Value
				rrcd0.Fields("ImportoAvere").Value = .Fields("ImportoAvere").Value
				rrcd0.Fields("ComodoAutoNumberSede").Value = .Fields("ComodoAutoNumberSede").Value
				rrcd0.Fields("idsedelocale").Value = .fields("idsedelocale").value
				rrcd0.Update()
				.MoveNext()
			Loop
			rrcd0.Close()
			.Close()
		End With

		' Refreshes all eight labels from the ids left by the loop, including the slots that
		' stayed at 0.
		DCIrpef0.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef0)
		DCIrpef1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef1)
		DCIrpef2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef2)
		DCIrpef3.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef3)
		DCIrpef4.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef4)
		DCIrpef5.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef5)
		DCIrpef6.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef6)
		DCIrpef7.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef7)

		On Error Resume Next
		rrcd0.Open("BustePagaIrpef" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		Dim ParnTrovati As Short
		' On an empty table ParnTrovati stays at 0, so all eight padding rows are added.
		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			ParnTrovati = rrcd0.RecordCount	'Serve Per Verificare Quanti Record Ci Sono
		End If

		' Pads the scratch table to eight rows. With 3 copied rows, five zero rows are added; with
		' eight or more rows, none are added.
		Do Until ParnTrovati >= 8
			ParnTrovati = ParnTrovati + 1


			rrcd0.AddNew()
			' Zeros mark a padding row. MemorizzaIrpef ignores such a row while its account is 0.
			' Once an account is set, the row is saved through the lookup by IdAutonumber 0.
			rrcd0.Fields("IdBusta").Value = 0
			rrcd0.Fields("idconto").Value = 0
			rrcd0.Fields("ImportoDare").Value = 0
			rrcd0.Fields("ImportoAvere").Value = 0
			rrcd0.Fields("ComodoAutoNumberSede").Value = 0
			rrcd0.Fields("idsedelocale").Value = 0
			rrcd0.Update()

		Loop

		Close_rrcd()

	End Sub

	Private Sub MemorizzaIrpef()
		On Error Resume Next
		' Only rows with an account are saved. A scratch row whose account is 0 writes nothing,
		' and any permanent row it came from keeps its old values.
		rrcd0.Open("select * from BustePagaIrpef" & NomePc & " where idconto >0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		Do While Not rrcd0.EOF
			sql = "Select * from bustepagairpef where idautonumber=" & rrcd0.Fields("IdBusta").Value & " order by idautonumber"
			With rrcd1
				.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				' When no permanent row has that IdAutonumber, a new line is added and tied to the
				' current slip through Id_Busta.
				If .EOF Then
					.AddNew()
					.Fields("idbusta").Value = Id_Busta
				End If
				' Only the account and the two amounts are written back; the site columns copied
				' into the scratch table are not.
				.Fields("idconto").Value = rrcd0.Fields("idconto").Value
				.Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
				.Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
				.Update()
				.Close()
			End With
			rrcd0.MoveNext()
		Loop
		' From here on, errors are reported: L0 shows the message, and Resume Next continues to
		' Exit Sub.
		On Error GoTo L0
		rrcd0.Close()
		Exit Sub
L0:
		MsgBox(Err.Description)
		Resume Next
	End Sub

End Class
