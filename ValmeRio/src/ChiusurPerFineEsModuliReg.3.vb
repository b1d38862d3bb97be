' Moves, at year end, the net foreign-currency balance that one project's row of the grid holds on
' the sending account into currency 1001, passing it through a transit account. For each currency
' and seat group found in partitadoppia, two double-entry transactions are appended, each as a
' pair of rows sharing one progressive number. The first reverses the group's balance on the
' sending account against the transit account in the group's own currency. The second posts the
' same euro amount in currency 1001 the other way round. The two transaction numbers are then
' stored together in partitadoppiaCollegate. The recordsets rrcd1, rrcd4 and rrcd10 and the
' variables sql, iii, N_Trans1 and N_Trans2 are not declared in this procedure and are shared with
' other code.
Imports ADODB
Partial Module ChiusurPerFineEsModuliReg

	''' <summary>
	''' Reads row C_rig of a grid passed late-bound as Object, so the cells Inviato and idprogetto
	''' must exist at run time. C_valuta1 is taken by value, so the values assigned to it here do
	''' not reach the caller.
	''' </summary>
	Sub AggiornaLggTrasf(DataGridC_Trasf As Object, C_rig As Integer, C_valuta1 As Double)
		' Until the first On Error Resume Next further down, any runtime error jumps to daw, which
		' resumes at the statement after the failing one, so that step is skipped instead of
		' ending the procedure.
		On Error GoTo daw
		EuroInviatiC_Trasf = DataGridC_Trasf.Rows(C_rig).Cells("Inviato").Value
		' A row whose Inviato cell is rejected by IsNt posts nothing.
		If IsNt(EuroInviatiC_Trasf) Then Exit Sub


		' iii receives each progressive journal number. N_Trans1 is reset so that the link record
		' written at the end refers to this call's transactions.
		iii = 0
		N_Trans1 = 0


		' Each result row is the net balance of the sending account for one currency, competence
		' seat and administrative seat: Importo in the euro columns and ImportoV in the currency's
		' own columns. Currency 1001 is excluded, so only balances in other currencies are moved.
		sql = "Select sum(Eurodepositi-europrelievi) As Importo,sum(importodepositi-importoprelievi) As ImportoV, idValuta,idsedecompetenza,idsedeamm"
		sql = sql & vbCrLf & " from partitadoppia"
		sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii() & ") And Not idValuta = 1001"

		sql = sql & vbCrLf & " And  idprogettorendiconto  = " & DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
		' The period runs from Id_DataEsercizio to the form's DataFine. If DataFine is not a date,
		' the procedure stops before any query, so nothing is posted.
		If Not IsDate(ValmeRio.ChiusurPerFineEs.DataFine.Text) Then Exit Sub
		sql = sql & vbCrLf & " And datatransazione between " & StringaData(Id_DataEsercizio) & " And " & StringaData(CDate(ValmeRio.ChiusurPerFineEs.DataFine.Text))

		sql = sql & vbCrLf & " GROUP BY idValuta,idsedecompetenza,idsedeamm"

		rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' If Open failed, daw has skipped the error and the recordset is still closed, so the
		' procedure leaves without posting.
		If rrcd1.State = ObjectStateEnum.adStateClosed Then Exit Sub
		Do While Not rrcd1.EOF

			' Groups with a null euro total are skipped. Jumping to MoveNext1 still advances the
			' cursor, so the loop can end.
			If IsNt(rrcd1.Fields("importo").Value) Then GoTo MoveNext1

			Dim Idcompetenza As Double
			Dim Id_Sede As Double

			Id_Sede = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
			Idcompetenza = Id_Sede

			' This recordset is opened only to append rows with AddNew. Rows that match the filter
			' are not changed.
			sql = "Select * from partitadoppia where idtransazione =0"
			rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

			' INVIA =	da giset dare/ C 5	euro
			' esercizio



			C_valuta1 = 1001
			' Takes the next journal number into iii. Both rows of the first transaction carry it
			' in numerotransazione.
			Call AggiornaProgressivoPrimaNotaserie(iii)

			'----------------------------------------------------------------------------------------------------------------------------------------
			' Trasferimento monete da valuta principale a  valuta secondaria

			N_Trans1 = iii
			N_Trans2 = iii

			' First row: clears the group's balance from the sending account in the group's
			' currency. ImportoV goes to importoprelievi and Importo to europrelievi, so a
			' positive balance becomes a withdrawal of the same size.
			rrcd4.AddNew()
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value

			' In the first transaction, both seat fields come from the grouped query row.
			rrcd4.Fields("IdSedeCompetenza").Value = rrcd1.Fields("IdSedeCompetenza").Value
			rrcd4.Fields("IdSedeAmm").Value = rrcd1.Fields("IdSedeAmm").Value

			rrcd4.Fields("dataTransazione").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("dataFattura").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("DataReport").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("Description").Value = ValmeRio.ChiusurPerFineEs.DescrizioneC_Trasf.Text
			rrcd4.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value

			rrcd4.Fields("Definito").Value = -1
			rrcd4.Fields("idContatto").Value = 0
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = iii

			rrcd4.Fields("eurodepositi").Value = 0
			rrcd4.Fields("importodepositi").Value = 0

			rrcd4.Fields("importoprelievi").Value = rrcd1.Fields("importov").Value    'vedi formato 
			rrcd4.Fields("eurodepositi").Value = 0
			rrcd4.Fields("europrelievi").Value = rrcd1.Fields("importo").Value

			' These four checks move any negative amount to the opposite column as a positive
			' value. Example: Importo = -50 gives europrelievi -50, so eurodepositi becomes 50 and
			' europrelievi 0. The next check then sees 50 and leaves it as it is.
			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
				rrcd4.Fields("europrelievi").Value = 0
			End If
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
				rrcd4.Fields("eurodepositi").Value = 0
			End If

			If rrcd4.Fields("importoprelievi").Value < 0 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
				rrcd4.Fields("importoprelievi").Value = 0
			End If
			If rrcd4.Fields("importodepositi").Value < 0 Then
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
				rrcd4.Fields("importodepositi").Value = 0
			End If

			'-------------------------------------
			rrcd4.Fields("idconto").Value = F_ContoInvii()
			Dim C001 As ADODB.Field
			' C001 refers to the IdGruppo field of the pending new row, so setting its Value sets
			' that row's group from the account through Conto_Collegato.
			C001 = rrcd4.Fields("IdGruppo")
			C001.Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
			' From here on, errors no longer go to daw: each failing statement, Update included,
			' is simply skipped for the rest of the procedure.
			On Error Resume Next
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0

			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If

			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			rrcd4.Fields("Darerendiconto").Value = 0
			rrcd4.Fields("AvereRendiconto").Value = 0

			'=====================================================================================================================
			rrcd4.Update()

			' Second row: mirrors the first on the transit account, putting the same amounts on
			' the deposit side, so the two rows of the transaction balance each other.
			rrcd4.AddNew()
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value

			rrcd4.Fields("IdSedeCompetenza").Value = rrcd1.Fields("IdSedeCompetenza").Value
			rrcd4.Fields("IdSedeAmm").Value = rrcd1.Fields("IdSedeAmm").Value
			rrcd4.Fields("dataTransazione").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("dataFattura").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("DataReport").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("Description").Value = ValmeRio.ChiusurPerFineEs.DescrizioneC_Trasf.Text
			rrcd4.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value

			rrcd4.Fields("Definito").Value = -1
			rrcd4.Fields("idContatto").Value = 0
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = iii

			rrcd4.Fields("eurodepositi").Value = 0
			rrcd4.Fields("importodepositi").Value = rrcd1.Fields("importov").Value    'vedi formato 
			rrcd4.Fields("importoprelievi").Value = 0

			rrcd4.Fields("eurodepositi").Value = rrcd1.Fields("importo").Value
			rrcd4.Fields("europrelievi").Value = 0

			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
				rrcd4.Fields("europrelievi").Value = 0
			End If
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
				rrcd4.Fields("eurodepositi").Value = 0
			End If

			If rrcd4.Fields("importoprelievi").Value < 0 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
				rrcd4.Fields("importoprelievi").Value = 0
			End If
			If rrcd4.Fields("importodepositi").Value < 0 Then
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
				rrcd4.Fields("importodepositi").Value = 0
			End If

			'-------------------------
			rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
			C001 = rrcd4.Fields("IdGruppo")
			C001.Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
			On Error Resume Next
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0

			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			rrcd4.Fields("Darerendiconto").Value = 0
			rrcd4.Fields("AvereRendiconto").Value = 0

			'=====================================================================================================================
			rrcd4.Update()
			' rrcd4 must be closed before it is opened again for the next transaction, because ADO
			' refuses Open on a recordset that is already open.
			rrcd4.Close()

			' Called once for each transaction, with its number and the global seat, after both of
			' its rows are saved.
			Call P_AggiornaLoco(iii, Id_SedeGlobale)

			'------------------------
			' Verifica disponibilità   valute
			'------------------------
			sql = "Select * from partitadoppia where idtransazione =0"
			rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

			' Gets a new number for the second transaction. N_Trans1 already holds the first
			' number, so only N_Trans2 moves to the new one.
			Call AggiornaProgressivoPrimaNotaserie(iii)
			If IsNt(N_Trans1) Then N_Trans1 = iii
			N_Trans2 = iii

			' In the second transaction, both seat fields take the seat of the project instead of
			' the grouped values.
			Id_Sede = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
			Dim IdsedeCompetenza As Double
			Dim IdSedeAmm As Double
			IdsedeCompetenza = Id_Sede
			Id_Sede = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
			IdSedeAmm = Id_Sede

			' Third row: the group's euro total enters the sending account in currency 1001.
			' Example: Importo 120 and ImportoV 100 give 100 withdrawn in currency and 120
			' deposited to the transit account in the first transaction. This row then deposits
			' 120 in 1001, and the fourth row withdraws 120 from the transit account.
			rrcd4.AddNew()
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value

			rrcd4.Fields("IdSedeCompetenza").Value = IdsedeCompetenza
			rrcd4.Fields("IdSedeAmm").Value = IdSedeAmm

			rrcd4.Fields("dataTransazione").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("dataFattura").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("DataReport").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("Description").Value = ValmeRio.ChiusurPerFineEs.DescrizioneC_Trasf.Text
			rrcd4.Fields("IdValuta").Value = 1001

			rrcd4.Fields("Definito").Value = -1
			rrcd4.Fields("idContatto").Value = 0
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = iii

			rrcd4.Fields("eurodepositi").Value = 0
			' Because the currency is 1001, the currency column receives the euro amount.
			rrcd4.Fields("importodepositi").Value = rrcd1.Fields("importo").Value    'vedi formato 
			rrcd4.Fields("importoprelievi").Value = 0

			rrcd4.Fields("eurodepositi").Value = rrcd1.Fields("importo").Value
			rrcd4.Fields("europrelievi").Value = 0

			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
				rrcd4.Fields("europrelievi").Value = 0
			End If
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
				rrcd4.Fields("eurodepositi").Value = 0
			End If

			If rrcd4.Fields("importoprelievi").Value < 0 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
				rrcd4.Fields("importoprelievi").Value = 0
			End If
			If rrcd4.Fields("importodepositi").Value < 0 Then
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
				rrcd4.Fields("importodepositi").Value = 0
			End If

			'-------------------------
			rrcd4.Fields("idconto").Value = F_ContoInvii()
			C001 = rrcd4.Fields("IdGruppo")
			C001.Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
			On Error Resume Next
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			' For currency 1001 the currency columns are copied from the euro columns after the
			' sign handling, so the two always match.
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			rrcd4.Fields("Darerendiconto").Value = 0
			rrcd4.Fields("AvereRendiconto").Value = 0

			rrcd4.Update()

			' Fourth row: the same euro amount leaves the transit account, balancing the third
			' row.
			rrcd4.AddNew()
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value

			rrcd4.Fields("IdSedeCompetenza").Value = IdsedeCompetenza
			rrcd4.Fields("IdSedeAmm").Value = IdSedeAmm

			rrcd4.Fields("dataTransazione").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("dataFattura").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("DataReport").Value = ValmeRio.ChiusurPerFineEs.DataTransazione.Text
			rrcd4.Fields("Description").Value = ValmeRio.ChiusurPerFineEs.DescrizioneC_Trasf.Text
			rrcd4.Fields("IdValuta").Value = 1001

			rrcd4.Fields("Definito").Value = -1
			rrcd4.Fields("idContatto").Value = 0
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = iii

			rrcd4.Fields("eurodepositi").Value = 0
			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = rrcd1.Fields("importo").Value
			rrcd4.Fields("eurodepositi").Value = 0
			rrcd4.Fields("europrelievi").Value = rrcd1.Fields("importo").Value

			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
				rrcd4.Fields("europrelievi").Value = 0
			End If
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
				rrcd4.Fields("eurodepositi").Value = 0
			End If

			If rrcd4.Fields("importoprelievi").Value < 0 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
				rrcd4.Fields("importoprelievi").Value = 0
			End If
			If rrcd4.Fields("importodepositi").Value < 0 Then
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
				rrcd4.Fields("importodepositi").Value = 0
			End If

			'-------------------------
			rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
			C001 = rrcd4.Fields("IdGruppo")
			C001.Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
			On Error Resume Next
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			rrcd4.Fields("Darerendiconto").Value = 0
			rrcd4.Fields("AvereRendiconto").Value = 0

			rrcd4.Update()
			rrcd4.Close()

			Call P_AggiornaLoco(iii, Id_SedeGlobale)


			' N_Trans1 keeps the first transaction's number and N_Trans2 the second's.
			If IsNt(N_Trans1) Then N_Trans1 = iii
			N_Trans2 = iii

			With rrcd10

				' Looks for the link record of the first transaction in the global seat. If none
				' exists, a new one is added and tagged with the form name; otherwise the existing
				' record is overwritten.
				sql = "select * from partitadoppiaCollegate"
				sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
				sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale


				.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If .EOF = True Then
					.AddNew()
					.Fields("idsede").Value = Id_SedeGlobale
					.Fields("Form").Value = Left("ChiusurPerFineEs", 100)
				End If
				' All four number fields are cleared first, so any slot left unused reads 0. Only
				' the first two slots are then filled, with the first and second transaction
				' numbers.
				.Fields("numerotransazione").Value = 0
				.Fields("NumeroTransazione1").Value = 0
				.Fields("NumeroTransazione2").Value = 0
				.Fields("NumeroTransazione3").Value = 0
				If Not IsNt(N_Trans1) Then .Fields("numerotransazione").Value = N_Trans1
				If Not IsNt(N_Trans2) Then .Fields("NumeroTransazione1").Value = N_Trans2

				.Update()
				.Close()
			End With

MoveNext1:

			' Reached both after posting and after a skipped group, so each group is visited once.
			rrcd1.MoveNext()
		Loop

		' C_valuta1 is set to 1001 inside the loop and reset here, but only the local copy
		' changes.
		rrcd1.Close()

		C_valuta1 = 0
		Exit Sub

daw:
		' Resumes at the statement after the one that raised the error, so execution continues
		' from there.
		Resume Next

	End Sub


End Module
