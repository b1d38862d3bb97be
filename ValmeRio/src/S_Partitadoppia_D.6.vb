' Records one double-entry pair for the foreign-currency case in the partitadoppia table. Aggiorna
' checks the dates, the site and the project lock, and works out the euro amount if needed. Inside
' one transaction it then adds two rows with the same transaction number: a deposit on C_Conto and
' a withdrawal on C_conto_2. After commit it updates the Loco and the schedules, shows the number
' and calls Prepara_inserimento. Closing the form clears the shared transaction, site and badge
' values before Back_Form.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class S_Partitadoppia_D
	Inherits System.Windows.Forms.Form
	'Riceve i dati da S_partita_doppia per l'inserimento di
	'una partita doppia caso straniero
	'
	Private Sub Aggiorna()
		'
		On Error GoTo AggiornaError
		'
		Dim N_transazione As Double
		' Set just after BeginTrans and cleared just after CommitTrans, so the error handler rolls
		' back only a transaction that is still open.
		Dim InTransazione As Boolean = False
		'
		If Not IsDate(Data.Text) Then
			MsgBox(S_WrongDate,MsgBoxStyle.Critical )
			Data.Focus()
			' Only the two IsDate checks set Errore; the later validation exits leave it
			' unchanged.
			Errore = True
			Exit Sub
		End If
		'
		'nr Transazione
		'
		'
		If Not IsDate(Data_report.Text) Then
			MsgBox(S_WrongDate,MsgBoxStyle.Critical )
			Data_report.Focus()
			Errore = True
			Exit Sub
		End If
		' An empty competence site stops the save with no message, only moving focus to the site
		' combo.
		If IsNt(C_SedeCompetenza) Then
			ComboSede.Focus()
			Exit Sub
		End If

		' The transaction date must pass DataDefinitivaLeggi, while the project check below uses
		' the report date instead.
		If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
			MsgBox(S_WrongDate,MsgBoxStyle.Critical )
			Data.Focus()
			Exit Sub
		End If
		'
		'
		If IsNt(Data_report.Text) Then
			MsgBox(S_WrongDate,MsgBoxStyle.OkOnly )
			Exit Sub
		End If
		If Not IsNt(C_progetto_2) Then
			If Not DataDefinitivaProgetto(CDate(Data_report.Text), C_progetto_2) Then
				MsgBox(S_WrongDate,MsgBoxStyle.Critical )
				Data_report.Focus()
				Exit Sub
			End If
		End If
		'
		If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
			C_SedeCompetenza = Sede_progetto(C_progetto_2)
		End If
		'


		'Calcola i cambi gia' avvenuti se Account.Text <> "" Allora
		If Not IsNt(account.Text) And Not IsNt(C_Valuta) And Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            accountE.Text = FormatNumber(F_CambioInforEuro(CDbl(account.Text) + 0, CDate(Data_report.Text), DataCombo4.Text), 2)
        End If
		' N_transazione goes through AggiornaProgressivoPrimaNota before the transaction opens,
		' and the value it then holds is stamped on both rows and shown in Nr_record.
		AggiornaProgressivoPrimaNota(N_transazione)
		'
		'apre recordset
		Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' The select on idtransazione = 0 only opens an updatable, pessimistically locked
        ' recordset for AddNew; both rows share this transaction, so neither is kept without the
        ' other.
        cn.BeginTrans()
        InTransazione = True
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
		rrcd4.Fields("dataTransazione").Value = Data.Text
		rrcd4.Fields("dataFattura").Value = Data.Text
		rrcd4.Fields("Description").Value = C_descrizione
		rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
		If Not IsDbNull(NrPr.Text) Then
			rrcd4.Fields("NrPr").Value = NrPr.Text
		End If
		rrcd4.Fields("IdValuta").Value = C_Valuta
		rrcd4.Fields("idconto").Value = C_Conto
		'ro
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		'ro
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("IdProgettoAdmin").Value = 0
		rrcd4.Fields("idContatto").Value = C_Contatto
		rrcd4.Fields("IdSedeAmm").Value = Id_SedeAmm
		'ro
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		'ro
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
		If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
			'ro
			rrcd4.Fields("Badge").Value = N_Badge
			rrcd4.Fields("idContatto").Value = 0
		End If
		' First row: the entered amount is a deposit on the main account, with the euro amount in
		' eurodepositi.
		rrcd4.Fields("importodepositi").Value = account.Text
		'
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = accountE.Text
		rrcd4.Fields("europrelievi").Value = 0
		'
		'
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
        '
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_2
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
		'
		If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
		If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = DataFattura.Text
		'
        rrcd4.Fields("DataReport").Value = Data_report.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = N_transazione
        ' A checked Check3 marks the row Definito and also skipped the euro recalculation above.
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            rrcd4.Fields("Definito").Value = 0
        Else
            rrcd4.Fields("Definito").Value = True
        End If
        rrcd4.Fields("Idpagamento").Value = 0
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For IdValuta 1001 the original-currency columns are overwritten with the euro columns,
        ' so both pairs hold the same values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by 0 leaves DValuta and AValuta at zero whatever the amount.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Report-currency amounts use the rate for currency, report date and project; e.g.
        ' importodepositi 100 at rate 1.1 gives Darerendiconto 110 and TassoCambio 1/1.1 ≈ 0.909.
        ' A zero rate makes that division fail and sends control to the error handler.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		'
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        'il tasso rendiconto va all'indietro
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Saves the first row; the second AddNew reuses the same open recordset.
        rrcd4.Update()
        'Seconda Riga
        rrcd4.AddNew()
		rrcd4.Fields("IdSedeAmm").Value = Id_SedeAmm
		rrcd4.Fields("dataTransazione").Value = Data.Text
		rrcd4.Fields("dataFattura").Value = Data.Text
		rrcd4.Fields("Description").Value = C_descrizione
		rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
		If Not IsDbNull(NrPr.Text) Then
			rrcd4.Fields("NrPr").Value = NrPr.Text
		End If
		rrcd4.Fields("IdValuta").Value = C_Valuta
		' Second row: the counter account and supplier take the same amount as a withdrawal, so
		' the pair balances.
		rrcd4.Fields("idconto").Value = C_conto_2
		rrcd4.Fields("IdProgettoAdmin").Value = 0
		rrcd4.Fields("idContatto").Value = C_fornitore_2
		' Unlike the first row, which uses N_Badge whenever the account uses badges, this row
		' takes a badge only when P_BadgeOri is not empty.
		If F_UsaBadge(rrcd4.Fields("idconto").Value) And Not IsNt(P_BadgeOri) Then
			rrcd4.Fields("Badge").Value = P_BadgeOri
			rrcd4.Fields("idContatto").Value = 0
		End If
		'ro
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		'ro
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_2
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("importodepositi").Value = 0
		' Same sign handling as the first row: a negative entry ends up as a positive deposit
		' here.
		rrcd4.Fields("importoprelievi").Value = account.Text
        rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = accountE.Text
		'
		'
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
        If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
		If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = DataFattura.Text
		'
        rrcd4.Fields("DataReport").Value = Data_report.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = N_transazione
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            rrcd4.Fields("Definito").Value = 0
        Else
            rrcd4.Fields("Definito").Value = True
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Same overwrite for IdValuta 1001 as on the first row, so both rows stay mirror images.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        '
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        '
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        'il tasso rendiconto va indietro
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
		rrcd4.Close()
		' Once committed, InTransazione is cleared, so an error in the later steps cannot roll
		' back the saved rows.
		cn.CommitTrans()
		InTransazione = False
		'
		'aggiorna il Loco
		P_AggiornaLoco(N_transazione, Id_SedeGlobale)
		' Runs outside the transaction; if it fails, the handler finds the recordset closed and no
		' open transaction, and the two rows remain.
		AggiornaScadenziari(N_transazione, Id_SedeGlobale, False)
		Nr_record.Text = CStr(N_transazione)
		' Cleared so the next entry does not carry over the previous NrPr.
		NrPr.Text = ""
		If Not IsNt(C_fornitore_2) Or Not IsNt(C_Contatto) Then
		End If
        '
        Prepara_inserimento()
		'
		Exit Sub
' After the message the pending rows are discarded and the later steps are skipped.
AggiornaError: 
		MsgBox(Err.Description)
		Errore = True
		If rrcd4.State = ObjectStateEnum.adStateOpen Then
			' CancelUpdate drops a row started by AddNew but not yet updated; a row already
			' updated is undone only by the rollback below.
			If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		If InTransazione Then cn.RollbackTrans()
		Exit Sub
	End Sub
	Private Sub S_Partita_doppia_dd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Errors in the cleanup are ignored so a failing step does not stop the remaining resets
		' and Back_Form.
		On Error Resume Next
		' Resets shared values so the next opening of the form starts without a leftover
		' transaction number, site or badge.
		N_transizione = 0
		Sede_Passaggio = 0 : P_BadgeOri = "" : N_Badge = ""
        Back_Form()
		'
	End Sub
	Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
		With NumeroFattura
			' Selecting the whole text on entry lets typing replace the previous invoice number.
			.Select(0, Len(.Text))
		End With
	End Sub
	
End Class
