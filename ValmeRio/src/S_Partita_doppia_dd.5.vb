' Saves a double-entry transaction as two rows in partitadoppia: a debit row on C_Conto and a
' credit row on C_conto_2, sharing the amount, transaction number, dates and project. Aggiorna
' first checks the form's dates, site and project, and fills accountE by currency conversion. It
' then gets a number through AggiornaProgressivoPrimaNota, writes both rows through one recordset,
' and hands that number to the follow-up procedures before resetting the form. Module-level values
' such as C_descrizione, C_Valuta and the badges are read here but not set; the close handler
' clears the shared ones.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class S_Partita_doppia_dd
	Inherits System.Windows.Forms.Form

	
	''' <summary>
	''' Returns without writing when a check fails; only the two bad-date cases also set Errore,
	''' while the later checks just move focus or show a message.
	''' </summary>
	Private Sub Aggiorna()
        Dim Nr_trans As Double
		
		' An error shows its message and stops the save, so the steps after a failing one do not
		' run.
		On Error GoTo errore
		
		If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			Data.Focus()
			Errore = True
			Exit Sub
		End If
		If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			Data_report.Focus()
			Errore = True
			Exit Sub
		End If
		
		
		' A missing competence site stops the save with no message, only focus moved to ComboSede.
		If IsNt(C_SedeCompetenza) Then 
			ComboSede.Focus()
			Exit Sub
		End If
		
		
		' DataDefinitivaLeggi checks the transaction date and DataDefinitivaProgetto the report
		' date for the project; the project check runs only when C_progetto_2 is set.
		If DataDefinitivaLeggi(CDate(Data.Text)) = False Then 
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			Data.Focus()
			Exit Sub
		End If
		If IsNt(Data_report.Text) Then 
            MsgBox(S_WrongDate())
			Exit Sub
		End If
		If Not IsNt(C_progetto_2) Then 
			If DataDefinitivaProgetto(CDate(Data_report.Text), C_progetto_2) = False Then 
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
				Data_report.Focus()
				Exit Sub
			End If
		End If
		
		' Project ids above 10000001 replace the chosen site with the project's own, e.g. 10000002
		' takes Sede_progetto(10000002), and both rows then store that site.
		If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then 
			C_SedeCompetenza = Sede_progetto(C_progetto_2)
		End If
		
		' accountE is recomputed from account at the report date, rounded to 2 decimals, only when
		' Check3 is unchecked; when it is checked the typed euro amount is kept and both rows get
		' Definito True.
		If Not IsNt(account.Text) And Not IsNt(C_Valuta) And Check3.CheckState <> 1 Then
			accountE.Text = FormatNumber(F_CambioInforEuro(CDbl(account.Text) + 0, CDate(Data_report.Text), (DataCombo4.Text)), 2)
		End If
		
		' Nr_trans is passed to AggiornaProgressivoPrimaNota before any row is written, then
		' stored as numerotransazione in both rows and passed to every follow-up call.
		Call AggiornaProgressivoPrimaNota(Nr_trans)
		
		' The query serves only to open an updatable keyset recordset with pessimistic locking;
		' rows are added with AddNew, not read.
		Tbloutput1 = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		rrcd4.AddNew()
		
		'..............DARE
		rrcd4.Fields("dataTransazione").Value = CStr(Data.Text)
		rrcd4.Fields("dataFattura").Value = CStr(Data.Text)
		
		rrcd4.Fields("Description").Value = C_descrizione
		rrcd4.Fields("Ref_Nr").Value = CStr(Ref_Nr.Text)
		If Not IsDbNull(NrPr.Text) Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
		End If
		rrcd4.Fields("IdValuta").Value = C_Valuta
		rrcd4.Fields("idconto").Value = C_Conto
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("IdProgettoAdmin").Value = 0
		rrcd4.Fields("IdSedeAmm").Value = (Id_SedeAmm)
		
		
		
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idContatto").Value = C_Contatto
		
		' For accounts that use badges, the debit row stores N_Badge and its contact is cleared to
		' 0.
		If F_UsaBadge(rrcd4.Fields("idconto").Value) Then 
			rrcd4.Fields("Badge").Value = N_Badge
			rrcd4.Fields("idContatto").Value = 0
		End If
		rrcd4.Fields("importodepositi").Value = account.Text
		rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = accountE.Text
        rrcd4.Fields("europrelievi").Value = 0
		' These checks move a negative amount into the opposite column as a positive one, so each
		' row ends with non-negative values; e.g. account -50 gives importodepositi 0 and
		' importoprelievi 50. One column of each pair is zero, so at most one swap happens per
		' pair.
		If rrcd4.Fields("europrelievi").Value < 0 Then 
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (- 1)
			rrcd4.Fields("europrelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then 
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (- 1)
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then 
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (- 1)
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("importodepositi").Value < 0 Then 
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (- 1)
			rrcd4.Fields("importodepositi").Value = 0
		End If
		rrcd4.Fields("idprogettorendiconto").Value = C_progetto_2
		rrcd4.Fields("IdSedeCompetenza").Value = (C_SedeCompetenza)
		If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = CStr(NumeroFattura.Text)
		If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = CStr(DataFattura.Text)
		rrcd4.Fields("DataReport").Value = Data_report.Text
		
		rrcd4.Fields("idsede").Value = (Identificasede.Id_SedeGlobale)
		rrcd4.Fields("numerotransazione").Value = Nr_trans
		If Check3.CheckState <> 1 Then
			rrcd4.Fields("Definito").Value = 0
		Else
			rrcd4.Fields("Definito").Value = True
		End If
		rrcd4.Fields("Idpagamento").Value = 0
        rrcd4.Fields("Correzione").Value = False
		rrcd4.Fields("Spunta").Value = CBool(0)
		
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
			
		' When IdValuta is 1001, the original-currency columns are overwritten with the euro ones,
		' so the row carries accountE instead of account.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		' Both products are with zero, so DValuta and AValuta always end as 0.
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * (0)
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * (0)
		' Report amounts multiply the row amount by F_TassoRendiconto for the row's currency,
		' report date and project, and TassoCambio stores its reciprocal; e.g. a rate of 0.5 on
		' 100 gives Darerendiconto 50 and TassoCambio 2.
		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Update()
		
		
		
		'............Avere
		rrcd4.AddNew()
		rrcd4.Fields("IdSedeAmm").Value = (Id_SedeAmm)
		rrcd4.Fields("dataTransazione").Value = CStr(Data.Text)
		rrcd4.Fields("dataFattura").Value = CStr(Data.Text)
		
		rrcd4.Fields("Description").Value = C_descrizione
		rrcd4.Fields("Ref_Nr").Value = CStr(Ref_Nr.Text)
        If Not IsDbNull(NrPr.Text) Then
            rrcd4.Fields("NrPr").Value = NrPr.Text
		End If
		rrcd4.Fields("IdValuta").Value = C_Valuta
		rrcd4.Fields("idconto").Value = C_conto_2
		rrcd4.Fields("IdProgettoAdmin").Value = 0
		rrcd4.Fields("idContatto").Value = C_fornitore_2
		' Unlike the debit row, the badge is applied only when P_BadgeOri is not empty; otherwise
		' the contact stays C_fornitore_2.
		If F_UsaBadge(rrcd4.Fields("idconto").Value) And Not IsNt(P_BadgeOri) Then
			rrcd4.Fields("Badge").Value = P_BadgeOri
			rrcd4.Fields("idContatto").Value = 0
		End If
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
		
		rrcd4.Fields("idprogettorendiconto").Value = C_progetto_2
		rrcd4.Fields("IdSedeCompetenza").Value = (C_SedeCompetenza)
		
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = account.Text
		
        rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = accountE.Text
		
		If rrcd4.Fields("europrelievi").Value < 0 Then 
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (- 1)
			rrcd4.Fields("europrelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then 
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (- 1)
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then 
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (- 1)
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("importodepositi").Value < 0 Then 
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (- 1)
			rrcd4.Fields("importodepositi").Value = 0
		End If
		If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = CStr(NumeroFattura.Text)
		If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = CStr(DataFattura.Text)
        rrcd4.Fields("DataReport").Value = Data_report.Text
		
		rrcd4.Fields("idsede").Value = (Identificasede.Id_SedeGlobale)
		rrcd4.Fields("numerotransazione").Value = Nr_trans
		If Check3.CheckState <> 1 Then
			rrcd4.Fields("Definito").Value = 0
		Else
			rrcd4.Fields("Definito").Value = True
		End If
		
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * (0)
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * (0)
		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Update()
		
		' Closed once both rows are saved; the follow-up calls receive only the transaction number
		' and the global site.
		rrcd4.Close()
		
		' These three run in order only after both rows are saved, each keyed by Nr_trans and
		' Id_SedeGlobale.
		Call P_AggiornaLoco(Nr_trans, Identificasede.Id_SedeGlobale)
		
		Call P_AggiornaNrPr(Nr_trans, Identificasede.Id_SedeGlobale)
		
		Call AggiornaScadenziari(Nr_trans, Identificasede.Id_SedeGlobale, False)
		
		' Shows the saved number, then clears NrPr and prepares the form for the next entry.
		Nr_record.Text = CStr(Nr_trans)
		NrPr.Text = ""
        Prepara_inserimento()
		
		Exit Sub
errore: 
		' The handler cancels only a row still being added and closes the recordset; a row already
		' saved by Update is not removed here.
		MsgBox(Err.Description)
		Errore = True
		If rrcd4.State <> ObjectStateEnum.adStateClosed Then
			If rrcd4.EditMode = EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		Exit Sub
	End Sub
	
	
	''' <summary>
	''' Clears the shared values this form used, including both badges, before returning to the
	''' previous form; On Error Resume Next lets Back_Form run even if a reset fails.
	''' </summary>
	Private Sub S_Partitadoppia_D_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		
		N_transizione = 0
		Sede_Passaggio = 0
        P_BadgeOri = ""
        N_Badge = ""
        Back_Form()
	End Sub
End Class
