' Posts a double-entry transaction to the partitadoppia table and handles the invoice-number field
' and two option buttons on the same form. ScdAggiorna checks the dates and the sede on the form,
' gets a transaction number, and appends two rows that share it. The first row puts the amount on
' PD_Conto as a deposit and the second puts it on PD_ContoCp as a withdrawal. Both rows use one
' report rate, and afterwards the number goes to follow-up procedures and the form is reset.
' Leaving the invoice-number field looks up the same number for the same contact and asks whether
' to keep a duplicate. The recordset rrcd4 is opened and closed inside ScdAggiorna, so it must be
' closed when the method is entered.
Option Strict Off
Option Explicit On

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Any check that fails moves the focus or shows S_WrongDate and exits before anything is
	''' written, so rows are only added once every check passes.
	''' </summary>
	Private Sub ScdAggiorna()
		Dim Num_Trans As Double
		'verifico le date
		On Error GoTo ErrorHandler
		'controllo sulle date
		If Not IsDate(SAData.Text) Then
			' Only the two date-format checks set ApriDbSede.Errore; the later checks exit without
			' setting it.
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			SAData.Focus()
			ApriDbSede.Errore = True
			Exit Sub
		End If
		
		If Not IsDate(SAData_report.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			SAData_report.Focus()
			ApriDbSede.Errore = True
			Exit Sub
		End If
		
		' This sede check runs before the override below, so a value from Sede_progetto is never
		' checked here.
		If IsNt(PD_SedeCom) Then
			SADcComp.Focus()
			Exit Sub
		End If
		
		' The transaction date must pass DataDefinitivaLeggi, and the report date is checked
		' against the project only when PD_ProgR is not empty.
		If Not DataDefinitivaLeggi(CDate(SAData.Text)) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			SAData.Focus()
			Exit Sub
		End If
		
		
		
		If IsNt(SAData_report.Text) Then
			MsgBox(S_WrongDate)
			Exit Sub
		End If
		If Not IsNt(PD_ProgR) Then
			If Not DataDefinitivaProgetto(CDate(SAData_report.Text), PD_ProgR) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				SAData_report.Focus()
				Exit Sub
			End If
		End If
		
		' When a report project is set and its id is above 10000001, the sede of competence comes
		' from Sede_progetto and replaces PD_SedeCom for both rows.
		If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
		End If
		
		' When ScdCheck3 is unchecked, the euro amount is recalculated from the typed amount at
		' the report date and rounded to 2 decimals; when it is checked, ScdAccountE is used as
		' typed.
		If Not IsNt(ScdAccount.Text) And Not IsNt(PD_Val) And ScdCheck3.CheckState <> System.Windows.Forms.CheckState.Checked Then
			ScdAccountE.Text = FormatNumber(F_CambioInforEuro(CDbl(ScdAccount.Text) + 0, CDate(SAData_report.Text), ScdDcValute.Text), 2)
		End If
		
        ' Both rows are stamped with the value Num_Trans holds after this call, and that value
        ' also links them in the follow-up procedures.
        Call AggiornaProgressivoPrimaNota(Num_Trans)
		' The filter is only there to get an updatable keyset on the table for AddNew, not to read
		' rows.
		Tbloutput1 = "select * FROM partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rrcd4.AddNew()
		rrcd4.Fields("dataTransazione").Value = SAData.Text
		rrcd4.Fields("dataFattura").Value = SAData.Text
		rrcd4.Fields("Description").Value = PD_Descrizione
		rrcd4.Fields("Ref_Nr").Value = ScdRef_Nr.Text
		If Not IsDBNull(ScdNrPr.Text) Then
			rrcd4.Fields("NrPr").Value = ScdNrPr.Text
		End If
		rrcd4.Fields("IdValuta").Value = PD_Val
		rrcd4.Fields("idconto").Value = PD_Conto
        rrcd4.Fields("idContatto").Value = 0
        ' For badge accounts the contact is cleared first, and F_UsaContatto can then set it
        ' again, so an account that uses both keeps PD_Contatto.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
            rrcd4.Fields("idContatto").Value = 0
        End If
        If F_UsaContatto(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = PD_Contatto
        End If
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("importodepositi").Value = ScdAccount.Text
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = ScdAccountE.Text
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        ' Negative amounts move to the opposite column as positive values. For example, ScdAccount
        ' of -50 gives importodepositi 0 and importoprelievi 50.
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
		rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
		rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
		If Not IsNt(ScdNumeroFattura.Text) Then
			rrcd4.Fields("NumerofatturaAcquisto").Value = ScdNumeroFattura.Text
		End If
		
		If Not IsNt(ScdDataFattura.Text) Then
			rrcd4.Fields("DataFattura").Value = ScdDataFattura.Text
		End If
		
		rrcd4.Fields("DataReport").Value = SAData_report.Text
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = Num_Trans
		rrcd4.Fields("Idpagamento").Value = 0
		' Definito mirrors ScdCheck3, so the same checkbox that skips the euro recalculation also
		' marks the rows as definite.
		If ScdCheck3.CheckState <> System.Windows.Forms.CheckState.Checked Then
			rrcd4.Fields("Definito").Value = 0
		Else
			rrcd4.Fields("Definito").Value = True
		End If
		rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
		' For currency id 1001 the native amounts are overwritten with the euro amounts, so the
		' two column pairs hold the same values.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		' From here on a failing statement jumps to ErrorHandler.
		On Error GoTo ErrorHandler
		Dim Cambio As Double
        ' The rate is computed once from the first row's currency, report date and report project.
        ' The second row has the same three values, so it reuses Cambio.
        Cambio = F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' The report amounts are the native amounts times Cambio, and TassoCambio stores the
        ' inverse. For example, Cambio 0.8 and deposit 100 give Darerendiconto 80 and TassoCambio
        ' 1.25.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
		' The counter row repeats the header fields but uses PD_ContoCp and PD_ContattoCp and puts
		' the amount on the withdrawal side, so the pair balances under one number.
		rrcd4.AddNew()
		rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        rrcd4.Fields("dataTransazione").Value = SAData.Text
        rrcd4.Fields("dataFattura").Value = SAData.Text
		rrcd4.Fields("Description").Value = PD_Descrizione
		rrcd4.Fields("Ref_Nr").Value = ScdRef_Nr.Text
		If Not IsDBNull(ScdNrPr.Text) Then
			rrcd4.Fields("NrPr").Value = ScdNrPr.Text
		End If
		rrcd4.Fields("IdValuta").Value = PD_Val
		rrcd4.Fields("idconto").Value = PD_ContoCp
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        ' Unlike the first row, the badge is written only when P_BadgeOri is not empty.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) And Not IsNt(P_BadgeOri) Then
            rrcd4.Fields("Badge").Value = P_BadgeOri
            rrcd4.Fields("idContatto").Value = 0
        End If
        If F_UsaContatto(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("idContatto").Value = PD_ContattoCp
        End If
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
		rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
		rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = ScdAccount.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = ScdAccountE.Text
        ' The same sign swap is applied, so a negative amount lands here as a positive deposit,
        ' mirroring the first row.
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
		If Not IsNt(ScdNumeroFattura.Text) Then
			rrcd4.Fields("NumerofatturaAcquisto").Value = ScdNumeroFattura.Text
		End If
		
		If Not IsNt(ScdDataFattura.Text) Then
			rrcd4.Fields("DataFattura").Value = ScdDataFattura.Text
		End If
		
		rrcd4.Fields("DataReport").Value = SAData_report.Text
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = Num_Trans
		If ScdCheck3.CheckState <> System.Windows.Forms.CheckState.Checked Then
			rrcd4.Fields("Definito").Value = 0
		Else
			rrcd4.Fields("Definito").Value = True
		End If
		rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        ' The recordset is closed before the follow-up procedures run, and each of them receives
        ' the transaction number and Id_SedeGlobale.
        rrcd4.Close()
        P_AggiornaLoco(Num_Trans, Id_SedeGlobale)
		P_AggiornaNrPr(Num_Trans, Id_SedeGlobale)
        AggiornaScadenziari(Num_Trans, Id_SedeGlobale, False)
		
		' The new number is shown to the user and the NrPr field is cleared before
		' ScdPrepara_inserimento gets the form ready for the next entry.
		ScdNr_record.Text = Num_Trans
        ScdNrPr.Text = ""
        If Not IsNt(PD_ContattoCp) = True Or Not IsNt(PD_Contatto) = True Then

        End If
        Call ScdPrepara_inserimento()
		Exit Sub
' The message is shown, any pending row is cancelled, the recordset is closed and the posting
' stops.
ErrorHandler: 
		' If the failure happens between AddNew and Update, the unsaved row is cancelled. A row
		' already saved with Update stays in the table.
		MsgBox(Err.Description)
		ApriDbSede.Errore = True
		If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
			If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		Exit Sub
	End Sub
	
	Private Sub ScdNumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdNumeroFattura.Enter
		With ScdNumeroFattura
			' Selecting all the text on entry lets typing replace the old invoice number.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub ScdNumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ScdNumeroFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) and Tab (9) are swallowed and move the focus to the invoice date.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ScdDataFattura.Focus()
		End If
	End Sub
	
	Private Sub ScdNumeroFattura_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdNumeroFattura.Leave
		' The duplicate check runs only when both an invoice number and a contact are present.
		If Not IsNt(ScdNumeroFattura.Text) And Not IsNt(PD_Contatto) Then
			TblInput = " select *"
			TblInput = TblInput & " FROM partitadoppia"
			TblInput = TblInput & " where"
			TblInput = TblInput & " idcontatto = " & PD_Contatto
			TblInput = TblInput & " and"
			' Single quotes are doubled so that a number such as O'1 stays inside the SQL string
			' literal.
			TblInput = TblInput & " numerofatturaacquisto = '" & Replace(ScdNumeroFattura.Text, "'", "''") & "'"
			rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rrcd0.EOF Then
				' The five language strings are set just before S_Ask is shown.
				ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
				ENG = "Invoice number already exists, double it?"
				ESP = "Ya existe el número de la factura, el doble que?"
				POR = "Número da fatura já existe, duplicá-la?"
				FRA = "Numéro de facture existe déjà, le doubler?"
				Dim rispostaStringa As MsgBoxResult
				rispostaStringa = MsgBox(S_Ask, MsgBoxStyle.Question + MsgBoxStyle.YesNo)
				
				' Yes keeps the duplicate and moves on to the invoice date. No selects the number
				' so it can be retyped, and in both cases the recordset is closed.
				If rispostaStringa = MsgBoxResult.Yes Then
					rrcd0.Close()
					ScdDataFattura.Focus()
					Exit Sub
				Else
					rrcd0.Close()
					With ScdNumeroFattura
						.Select(0, Len(.Text))
					End With
					Exit Sub
				End If
			Else
				rrcd0.Close()
			End If
		End If
    End Sub
	
    Private Sub ScdOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdOption10.Click
        ' Checking either option clears the other two options and reloads with ScdCaricaDcBitem.
        ' Unchecking one does nothing.
        If eventSender.Checked Then
            ScdOption11.Checked = False
            ScdOption12.Checked = False
            ScdCaricaDcBitem()
        End If
    End Sub
	
	Private Sub ScdOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdOption11.Click
		If eventSender.Checked Then
			ScdOption10.Checked = False
			ScdOption12.Checked = False
            ScdCaricaDcBitem()
        End If
    End Sub
End Class
