' Posts a currency change as linked rows of the partitadoppia table inside a single database
' transaction. It writes one row on the account from F_ContoInvii with the net changed amount, one
' on PD_Conto with the euro amount, and, when bank charges are entered, one on PD_ContoSpese.
' Every row shares the registration number, the shared recordset rrcd4, the connection cn and the
' PD_ values for project and sedi. After the commit the number goes back to the form and
' P_AggiornaLoco runs; any error rolls back and is raised again to the caller.
Partial Module I_PD_Contab

	''' <summary>
	''' Reads its amounts and date from the I_PD form controls, so those must already hold values
	''' that convert to numbers and dates. The PD_ values, N_Badge and Id_SedeGlobale must be set
	''' before the call.
	''' </summary>
	Public Sub AVCAggiorna_Lgg()

		Dim Conta As Double
		Dim NumeroRegistrazione As Double
		Dim rsDati As ADODB.Recordset
		rsDati = New ADODB.Recordset
		Dim InTransazione As Boolean = False

		' The competent sede is taken from the project only above 10000001; otherwise PD_SedeCom
		' keeps whatever value it already had.
		If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
		End If

		On Error Resume Next
		On Error GoTo ErrorHandler
		' Runs before BeginTrans, so the number it supplies falls outside the rollback done in the
		' error handler.
		AggiornaProgressivoPrimaNota(NumeroRegistrazione)
		I_PD.ACVNumerotransazione_S.Text = NumeroRegistrazione
		MsgBox(S_InfoRcdNr() & NumeroRegistrazione)

		' The query is only a way to open an updatable recordset for AddNew; the rows it matches
		' are never read.
		TblOutput = "select * from partitadoppia where idtransazione =0"
		cn.BeginTrans()
		' The flag tells the error handler whether a rollback is needed, so it is set right after
		' BeginTrans.
		InTransazione = True
		rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		'  *************Euro come valuta**********************

		rrcd4.AddNew()
		' Fixed project id, the same value used as the lower bound in the PD_ProgR check above.
		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("dataTransazione").Value = I_PD.ACVIddate.Text
		rrcd4.Fields("dataFattura").Value = I_PD.ACVIddate.Text
		rrcd4.Fields("Description").Value = "Change currency "
		rrcd4.Fields("Ref_Nr").Value = ""
		rrcd4.Fields("idconto").Value = F_ContoInvii()
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = I_PD.ACVIddate.Text
		' Badge is written only for accounts that F_UsaBadge flags; other rows leave the field
		' untouched.
		If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
		rrcd4.Fields("idcontatto").Value = 0
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("europrelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		' Text is converted to the field's type when assigned. A negative amount moves to the
		' other side: "-250" gives europrelievi 250 and eurodepositi 0.
		rrcd4.Fields("eurodepositi").Value = I_PD.ACVNettoCambiato.Text
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
			rrcd4.Fields("europrelievi").Value = 0
		End If
		rrcd4.Fields("IdValuta").Value = 1001
		' The currency amounts copy the euro amounts, so both pairs always hold the same values
		' for this fixed currency.
		rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
		rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

		rrcd4.Fields("Definito").Value = True
		rrcd4.Fields("Spunta").Value = 0
		rrcd4.Fields("Correzione").Value = 0
		rrcd4.Fields("ReportLocked").Value = 0
		rrcd4.Fields("EtsLocked").Value = 0
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
		rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
		rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
		'attenzione alla sede amministrativa =0 ho fatto così per verifica  servirebbe per un rimborso di pr a pd
		If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
		rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
		On Error GoTo ErrorHandler
		'questa parte viene compilata durante i riporti di saldo a nuovo


		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0


		' Report amounts are the currency amounts times the report rate for the currency, date and
		' report project; TassoCambio stores the inverse, so a rate of 0.5 gives Dare 125 for 250
		' and TassoCambio 2.
		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("Dividi").Value = 1
		' Update writes the first row inside the open transaction; it is kept only once
		' CommitTrans runs.
		rrcd4.Update()

		'******************************************

		rrcd4.AddNew()
		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("dataTransazione").Value = I_PD.ACVIddate.Text
		rrcd4.Fields("dataFattura").Value = I_PD.ACVIddate.Text
		rrcd4.Fields("Description").Value = "Change currency "
		rrcd4.Fields("Ref_Nr").Value = ""
		rrcd4.Fields("idconto").Value = PD_Conto
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = I_PD.ACVIddate.Text
		If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
		rrcd4.Fields("idcontatto").Value = 0
		rrcd4.Fields("Definito").Value = True
		rrcd4.Fields("Spunta").Value = 0
		rrcd4.Fields("Correzione").Value = 0
		rrcd4.Fields("ReportLocked").Value = 0
		rrcd4.Fields("EtsLocked").Value = 0

		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		' Here the euro amount goes on the prelievi side, opposite to the first row, so two
		' positive inputs give a deposit on one account and a withdrawal on the other. A value of
		' "-300" ends as eurodepositi 300.
		rrcd4.Fields("europrelievi").Value = I_PD.AVCAmountInEuro.Text
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
			rrcd4.Fields("europrelievi").Value = 0
		End If
		rrcd4.Fields("IdValuta").Value = 1001
		rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
		rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
		rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
		rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
		If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
		rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
		On Error GoTo ErrorHandler
		'questa parte viene compilata durante i riporti di saldo a nuovo

		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0

		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("Dividi").Value = 1

		rrcd4.Update()

		' The charges row is added only when IsNt reports the charges box as filled.
		If IsNt(I_PD.ACVBankcharges.Text) = False Then
			rrcd4.AddNew()

			rrcd4.Fields("dataTransazione").Value = I_PD.ACVIddate.Text
			rrcd4.Fields("dataFattura").Value = I_PD.ACVIddate.Text
			rrcd4.Fields("Description").Value = "Bank service charge to change currency"
			rrcd4.Fields("Ref_Nr").Value = ""
			rrcd4.Fields("idconto").Value = PD_ContoSpese
			rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

			rrcd4.Fields("idcontatto").Value = 0

			rrcd4.Fields("DataReport").Value = I_PD.ACVIddate.Text

			rrcd4.Fields("Definito").Value = True
			rrcd4.Fields("Spunta").Value = 0
			rrcd4.Fields("Correzione").Value = 0
			rrcd4.Fields("ReportLocked").Value = 0
			rrcd4.Fields("EtsLocked").Value = 0
			If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge

			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = 0

			rrcd4.Fields("europrelievi").Value = 0
			rrcd4.Fields("eurodepositi").Value = 0
			' Charges start on the deposit side; the sign checks below move a negative amount to
			' prelievi.
			rrcd4.Fields("eurodepositi").Value = I_PD.ACVBankcharges.Text
			rrcd4.Fields("europrelievi").Value = 0
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
				rrcd4.Fields("eurodepositi").Value = 0
			End If
			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
				rrcd4.Fields("europrelievi").Value = 0
			End If

			rrcd4.Fields("IdValuta").Value = 1001


			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = I_PD.ACVNumerotransazione_S.Text
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			' The field ends with NumeroRegistrazione, the same number as the other rows of this
			' change.
			rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
			rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

			' Unlike the other two rows, the project comes from the charges account through
			' Progetto_Collegato instead of the fixed id.
			rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
			rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
			If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
			rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
			On Error GoTo ErrorHandler
			'questa parte viene compilata durante i riporti di saldo a nuovo

			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0

			rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), _
																													  rrcd4.Fields("DataReport").Value, _
																													  rrcd4.Fields("idprogettorendiconto").Value)

			rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value),
																													  rrcd4.Fields("DataReport").Value,
																													  rrcd4.Fields("idprogettorendiconto").Value)
			rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
			rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value),
																													  rrcd4.Fields("DataReport").Value,
																													  rrcd4.Fields("idprogettorendiconto").Value)

			rrcd4.Fields("Dividi").Value = 1
			rrcd4.Update()

		End If

		' The recordset is closed before the commit, so the handler finds it closed if CommitTrans
		' fails.
		rrcd4.Close()
		cn.CommitTrans()
		InTransazione = False

		I_PD.ACVNumerotransazione_S.Text = NumeroRegistrazione

		' Runs after the commit, so a failure here reaches the handler with the ledger rows
		' already saved and no rollback done.
		P_AggiornaLoco(NumeroRegistrazione, Id_SedeGlobale)

		' Keeps the normal path from falling into the handler.
		Exit Sub


ErrorHandler:

		' Err is captured first because the cleanup calls below can reset it before the re-raise.
		Dim ErrNum As Integer = Err.Number
		Dim ErrDesc As String = Err.Description
		' The pending row is discarded and the entries already written for this transaction are
		' rolled back, so no partial set is kept. The error goes to AVCCommand1_Click, which shows
		' it and posts no counter side.
		If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
			' A row still in AddNew is cancelled so that Close does not try to save it.
			If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		If InTransazione Then cn.RollbackTrans()
		' Raises the error again with the original number and description, so the caller sees the
		' first failure and not one from the cleanup.
		Err.Raise(ErrNum, , ErrDesc)

	End Sub

End Module
