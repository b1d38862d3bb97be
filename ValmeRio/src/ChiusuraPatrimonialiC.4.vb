' Posts the closing of a balance as two linked double-entry transactions written through the ADODB
' recordset rrcd4, then records the link in partitadoppiaCollegate. Estingui reads the account,
' group, badge, contact, currency and report project from the current row of rrcd0, and the
' amounts from importo and Euro. The first transaction pairs a deposit on the rrcd0 account with a
' withdrawal on a transitory account. The second transaction reverses those sides under the sites
' passed in and report project 10000001. rrcd4 must be open on entry because the method closes it
' at the end, and rrcd0 must be on the row being closed.
Imports ADODB

Partial Friend Class ChiusuraPatrimonialiC
	Inherits System.Windows.Forms.Form
#Region "Dichiarazioni"

	''' <summary>
	''' Writes four rows into rrcd4, two per transaction number, with each pair holding the same
	''' amounts on opposite sides so that each transaction balances. C_Sede and C_SedeAmm are only
	''' read here and set the sites of the second pair, while the first pair copies its sites from
	''' rrcd0.
	''' </summary>
	Private Sub Estingui(ByRef C_Sede As Double, ByRef C_SedeAmm As Double)

		' When IsNothing.IsNt holds for Euro, the method returns before taking a transaction
		' number, so no rows or link are written and rrcd4 is left open.
		If IsNothing.IsNt(Euro) Then Exit Sub

		' The first pair of rows uses iii as it stands after this call, and the same value is kept
		' in N_TransL1 for the link record at the end.
		ErrorHandling.AggiornaProgressivoPrimaNota(iii)
		Nr_Record.Text = iii
		' Inizio is set only while it is still empty, so across repeated calls it keeps the first
		' number used, while Fine always follows the latest one.
		If IsNothing.IsNt(Inizio) Then Inizio = CInt(iii)
		Fine = CInt(iii)


		Sede_Passaggio = Id_SedeGlobale
		N_TransL1 = iii

		' rrcd4 must already be open and updatable, because AddNew is called on it four times in a
		' row.
		With rrcd4
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""
			' The first row posts to the account of the rrcd0 row being closed, on the deposit
			' side.
			.Fields("idconto").Value = rrcd0.Fields("idconto").Value    'ok conto 3
			' Badge is filled only for accounts where F_UsaBadge is true; otherwise the field
			' keeps what AddNew gave it.
			If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) = True Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value               'ok conto 3
			End If


			.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value 'gruppo contabile dove ora il conto è Debitore e quindi AVERE

			.Fields("idContatto").Value = 0
			' The contact is copied only when rrcd0 has one and F_Anagrafica accepts the account;
			' otherwise it stays 0 from the line above. And does not short-circuit, so
			' F_Anagrafica runs in both cases.
			If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And
					 Funzioni_leggi_conto_fornitori.F_Anagrafica(.Fields("idconto").Value) = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

			.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
			.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
			' The project comes from Progetto_Collegato for the account, while the report project
			' is copied from rrcd0.
			.Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
			.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = True
			' All four amount columns are zeroed first, and the real amounts are then written to
			' one side only.
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0

			.Fields("importodepositi").Value = importo
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = Euro
			.Fields("europrelievi").Value = 0

			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
				.Fields("europrelievi").Value = 0
			End If

			' These blocks keep every amount non-negative by moving a negative value to the
			' opposite side. For example, Euro = -50 gives eurodepositi -50, so this block sets
			' europrelievi to 50 and eurodepositi to 0. importo is handled the same way in the
			' next two blocks.
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
				.Fields("eurodepositi").Value = 0
			End If

			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
				.Fields("importoprelievi").Value = 0
			End If

			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
				.Fields("importodepositi").Value = 0
			End If

		End With


		''non cancellare

		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		' For IdValuta 1001, the currency amounts are overwritten with the euro amounts after sign
		' normalization, so both column pairs agree.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		' Multiplying by 0 leaves DValuta and AValuta at zero whatever the amount.
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0 'importo in valuta Dare
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		With rrcd4

			' Report amounts are the currency amounts times F_TassoRendiconto for the row's
			' currency, report date and report project. For example, importodepositi 100 with a
			' rate of 1.2 gives Darerendiconto 120.
			.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
			' TassoCambio stores the reciprocal of that same rate, so a rate of 1.2 gives about
			' 0.833.
			.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

		End With


		' Each row is passed to Cn_rcd1Update before the next AddNew starts a new row on the same
		' recordset.
		Cn_rcd1Update(rrcd4)


		With rrcd4

			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""
			.Fields("idContatto").Value = 0
			' Check2 chooses between two transitory accounts, and row 3 repeats the same choice,
			' so both transactions use the same transitory account.
			If Check2.CheckState = CheckState.Unchecked Then
				.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorio()
			Else
				.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE() 'conto zero
			End If
			If F_UsaBadge(.Fields("idconto").Value) = True Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value               'ok conto 3
			End If

			' Unlike the first row, the group here comes from Conto_Collegato on the transitory
			' account rather than from rrcd0.
			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value) 'gruppo contabile dove ora il conto è Debitore e quindi AVERE

			.Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
			.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
			.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = True
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0

			.Fields("importodepositi").Value = 0
			' The second row mirrors the first, with the same importo and Euro on the withdrawal
			' side, so after normalization the two rows of this transaction offset each other.
			.Fields("importoprelievi").Value = importo
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = Euro

			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
				.Fields("europrelievi").Value = 0
			End If

			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
				.Fields("eurodepositi").Value = 0
			End If

			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
				.Fields("importoprelievi").Value = 0
			End If

			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
				.Fields("importodepositi").Value = 0
			End If

		End With
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0 'importo in valuta Dare
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		With rrcd4
			.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
			.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

		End With

		Cn_rcd1Update(rrcd4)
		' A second transaction number is taken here. Rows 3 and 4 use it, and it is kept in
		' N_TransL2.
		ErrorHandling.AggiornaProgressivoPrimaNota(iii)
		Nr_Record.Text = iii
		Sede_Passaggio = Id_SedeGlobale
		If IsNothing.IsNt(Inizio) Then Inizio = CInt(iii)
		Fine = CInt(iii)
		N_TransL2 = iii

		With rrcd4

			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""

			If Check2.CheckState = CheckState.Unchecked Then
				.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorio()
			Else
				.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE() 'conto zero
			End If

			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
			.Fields("idContatto").Value = 0

			' The second pair takes its sites from the caller's C_Sede and C_SedeAmm and fixes the
			' report project at 10000001 instead of copying rrcd0, so the report rates below are
			' looked up for that project.
			.Fields("IdSedeCompetenza").Value = C_Sede
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
			.Fields("idprogettorendiconto").Value = 10000001
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = True
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0

			' Row 3 puts the amount on the deposit side of the transitory account, reversing the
			' side that account had in row 2.
			.Fields("importodepositi").Value = importo
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = Euro
			.Fields("europrelievi").Value = 0

			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
				.Fields("europrelievi").Value = 0
			End If

			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
				.Fields("eurodepositi").Value = 0
			End If

			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
				.Fields("importoprelievi").Value = 0
			End If

			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
				.Fields("importodepositi").Value = 0
			End If

		End With
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0 'importo in valuta Dare
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		With rrcd4
			.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

			.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
			.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

		End With

		Cn_rcd1Update(rrcd4)

		With rrcd4

			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""
			' Row 4 returns to the rrcd0 account on the withdrawal side, offsetting row 1's
			' deposit but under the caller's sites and the fixed report project.
			.Fields("idconto").Value = rrcd0.Fields("idconto").Value    'ok conto 3
			.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
			If F_UsaBadge(.Fields("idconto").Value) = True Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value               'ok conto 3
			End If


			.Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
			.Fields("idContatto").Value = 0
			If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And
					 Funzioni_leggi_conto_fornitori.F_Anagrafica(.Fields("idconto").Value) = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

			.Fields("idprogettorendiconto").Value = 10000001
			.Fields("IdSedeCompetenza").Value = C_Sede
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = True
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0

			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = importo
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = Euro

			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
				.Fields("europrelievi").Value = 0
			End If

			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
				.Fields("eurodepositi").Value = 0
			End If

			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
				.Fields("importoprelievi").Value = 0
			End If

			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
				.Fields("importodepositi").Value = 0
			End If

		End With
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0 'importo in valuta Dare
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		With rrcd4
			.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
			.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
			.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

		End With
		Cn_rcd1Update(rrcd4)
		With rrcd1
			' The link record is found by the first transaction number and the current site, with
			' both values concatenated into the SQL text.
			sql = "select * from partitadoppiaCollegate"
			sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
			sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			' When no record exists, a new one is added and stamped with the site and the form
			' Name, cut to 100 characters; an existing record is updated in place.
			If .EOF = True Then
				.AddNew()
				.Fields("idsede").Value = Id_SedeGlobale
				.Fields("Form").Value = Strings.Left(Name, 100)
			End If

			' All four number columns are reset before filling. As a result, only
			' numerotransazione and NumeroTransazione1 carry values, and NumeroTransazione2 and
			' NumeroTransazione3 end at 0, even on a reused record.
			.Fields("numerotransazione").Value = 0
			.Fields("NumeroTransazione1").Value = 0
			.Fields("NumeroTransazione2").Value = 0
			.Fields("NumeroTransazione3").Value = 0

			' A number is written only when IsNothing.IsNt does not hold for it; otherwise the
			' column keeps the 0 set just above.
			If IsNothing.IsNt(N_TransL1) = False Then .Fields("numerotransazione").Value = N_TransL1
			If IsNothing.IsNt(N_TransL2) = False Then .Fields("NumeroTransazione1").Value = N_TransL2

			.Update()
			.Close()
		End With
		' rrcd4 is closed here, so callers must reopen it before calling Estingui again.
		rrcd4.Close()
		' The two transaction numbers and the site are passed on to P_AggiornaLocoSerie only after
		' the link record has been saved and closed.
		P_AggiornaLocoSerie(N_TransL1, N_TransL2, Id_SedeGlobale)

	End Sub
#End Region
End Class
