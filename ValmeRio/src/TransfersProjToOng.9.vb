' Records a transfer from a project to the organisation as two linked rows in the partitadoppia
' table, written through an ADODB recordset. The routine first checks the entered date and both
' exchange-rate fields, then takes a new transaction number. It adds a deposit-side row on the
' account from F_ProgettiDebiti_V_Ong and a withdrawal-side row on the bank account in
' C_contobanca, and both rows carry that number. Amounts, the report project and the site values
' come from shared state set outside this routine, and salvataggio_pn is set once both rows have
' been written.
Imports ADODB
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    Private Sub AggLgg_ProjToOngScarica()

		' Passed to AggiornaProgressivoPrimaNota; its value after that call is shown to the user
		' and written to both rows.
		Dim Numerotransazione As Double

        C_bank = 0

        ' C_SedeC is looked up only when a report project is set above 10000001; otherwise it
        ' keeps its earlier value.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If

        ' From here errors do not stop the routine. A failing statement is skipped and the next
        ' one runs, so later steps still execute; only a failed save of the first row is shown and
        ' ends the routine before the bank row.
        On Error Resume Next
        Id_Progetto = C_ProgettoRendiconto


        ' DataDefinitivaLeggi must accept the date before the project check runs; on rejection
        ' focus returns to the date box with no message.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) = True Then
            GoTo PROSEGUI
        Else
            Iddate.Focus()
            Exit Sub
        End If

PROSEGUI:
        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        ' Non-numeric rate text ends the routine silently, before any transaction number is taken.
        If Not IsNumeric(ExchangeRate.Text) Then
            Exit Sub
        End If
        If Not IsNumeric(ExchangeRate_C.Text) Then
            Exit Sub
        End If

        AggiornaProgressivoPrimaNota(Numerotransazione)

        Numerotransazione_S.Text = Numerotransazione
        MsgBox(S_InfoRcdNr() & Numerotransazione)


		' This filter is only used to open an updatable keyset recordset with pessimistic locking
		' for AddNew; the rows it matches are not read.
		TblOutput = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		rrcd4.AddNew()
		rrcd4!IdProgetto = 10000001
		rrcd4!DataTransazione = Iddate.Text
		rrcd4!DataFattura = Iddate.Text
		rrcd4!Description = Description.Text
		rrcd4!Ref_Nr = ""
		rrcd4!idConto = F_ProgettiDebiti_V_Ong()
		rrcd4!IdGruppo = Conto_Collegato(rrcd4!idConto)
		rrcd4!DataReport = Iddate.Text
		rrcd4!DataFattura = Iddate.Text
		rrcd4!idContatto = 0
        ' When the currency id is above 1001 the converted amount goes to deposits; otherwise both
        ' currency columns start at zero and are filled from the euro columns further down if the
        ' id is 1001.
        If C_ValutaSC > 1001 Then
			rrcd4!ImportoDepositi = Importo_cambiato
			rrcd4!ImportoPrelievi = 0
		Else
			rrcd4!ImportoDepositi = 0
			rrcd4!ImportoPrelievi = 0
		End If

		rrcd4!Eurodepositi = Parziale_Euro_Cambiato
		rrcd4!Europrelievi = 0
		' Negative values move to the opposite column as positives: ImportoDepositi -50 becomes
		' ImportoPrelievi 50 with deposits 0, and the next check then leaves 50 as it is.
		If rrcd4!Importodepositi < 0 Then
			rrcd4!ImportoPrelievi = rrcd4!ImportoDepositi * (-1)
			rrcd4!ImportoDepositi = 0
		End If
		If rrcd4!ImportoPrelievi < 0 Then
			rrcd4!ImportoDepositi = rrcd4!ImportoPrelievi * (-1)
			rrcd4!ImportoPrelievi = 0
		End If
		If rrcd4!Eurodepositi < 0 Then
			rrcd4!Europrelievi = rrcd4!EuroDepositi * (-1)
			rrcd4!Eurodepositi = 0
		End If
		If rrcd4!Europrelievi < 0 Then
			rrcd4!Eurodepositi = rrcd4!Europrelievi * (-1)
			rrcd4!Europrelievi = 0
		End If
		rrcd4!IdValuta = C_ValutaSC
		rrcd4!Spunta = 0
		rrcd4!Correzione = 0
		rrcd4!Definito = True
		rrcd4!IdSede = Id_SedeGlobale
		rrcd4!Numerotransazione = Numerotransazione
		rrcd4!IdProgettoRendiconto = C_ProgettoRendiconto
		rrcd4!IdSedeCompetenza = C_SedeC

		' An unset C_SedeAmm falls back to C_SedeC and keeps that value for the second row.
		If IsNt(C_SedeAmm) Then
			C_SedeAmm = C_SedeC
		End If

		rrcd4!IdSedeAmm = C_SedeAmm

		On Error Resume Next

		On Error Resume Next
		rrcd4!DValuta = 0
		rrcd4!AValuta = 0
		If rrcd4!idvaluta = 1001 Then
			rrcd4!ImportoDepositi = rrcd4!EuroDepositi
			rrcd4!ImportoPrelievi = rrcd4!EuroPrelievi
		End If
		rrcd4!DValuta = rrcd4!ImportoDepositi * 0
		rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
		' Report values are the amounts times the F_TassoRendiconto rate for this currency, date
		' and project, and TassoCambio stores the reciprocal, so a rate of 0.5 gives 2.
		rrcd4!DareRendiconto = rrcd4!ImportoDepositi * F_TassoRendiconto(StringaValuta(rrcd4!idvaluta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
		rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * F_TassoRendiconto(StringaValuta(rrcd4!idvaluta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
		rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
		rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!idvaluta), rrcd4!DataReport, rrcd4!idprogettorendiconto)


		' Err is cleared so only an Update error is caught; on failure the row is cancelled, no
		' bank row is written, and the transaction number has already been taken.
		Err.Clear()
		rrcd4.Update()
		If Err.Number <> 0 Then
			MsgBox(Err.Description, MsgBoxStyle.Critical)
			rrcd4.CancelUpdate()
			rrcd4.Close()
			Exit Sub
		End If

		' The bank row reuses the same number and date, with the amount on the withdrawal side,
		' mirroring the first row.
		rrcd4.AddNew()
		rrcd4!IdProgetto = 10000001
		rrcd4!DataTransazione = Iddate.Text
		rrcd4!DataFattura = Iddate.Text
		rrcd4!Description = Description.Text
		rrcd4!Ref_Nr = ""
		rrcd4!idConto = C_contobanca
		rrcd4!IdGruppo = Conto_Collegato(rrcd4!idConto)
		rrcd4!DataReport = Iddate.Text
		rrcd4!DataFattura = Iddate.Text
		rrcd4!idContatto = 0
		rrcd4!IdValuta = C_ValutaSC
		rrcd4!Spunta = 0
		rrcd4!Correzione = 0
		rrcd4!Definito = True
        If C_ValutaSC > 1001 Then
			rrcd4!ImportoDepositi = 0
			rrcd4!ImportoPrelievi = Importo_cambiato
		Else
			rrcd4!ImportoDepositi = 0
			rrcd4!ImportoPrelievi = 0
		End If

		' Deposits are zeroed whatever branch ran above, and the euro amount goes to withdrawals.
		rrcd4!Importodepositi = 0
		rrcd4!Eurodepositi = 0
		rrcd4!Europrelievi = Parziale_Euro_Cambiato

		If rrcd4!Importodepositi < 0 Then
			rrcd4!ImportoPrelievi = rrcd4!ImportoDepositi * (-1)
			rrcd4!ImportoDepositi = 0
		End If
		If rrcd4!ImportoPrelievi < 0 Then
			rrcd4!ImportoDepositi = rrcd4!ImportoPrelievi * (-1)
			rrcd4!ImportoPrelievi = 0
		End If
		If rrcd4!Eurodepositi < 0 Then
			rrcd4!Europrelievi = rrcd4!EuroDepositi * (-1)
			rrcd4!Eurodepositi = 0
		End If
		If rrcd4!Europrelievi < 0 Then
			rrcd4!Eurodepositi = rrcd4!Europrelievi * (-1)
			rrcd4!Europrelievi = 0
		End If
		rrcd4!IdSede = Id_SedeGlobale
		rrcd4!Numerotransazione = Numerotransazione
		rrcd4!IdProgettoRendiconto = C_ProgettoRendiconto
		rrcd4!IdSedeCompetenza = C_SedeC
		If IsNt(C_SedeAmm) Then
			C_SedeAmm = C_SedeC
		End If
		rrcd4!IdSedeAmm = C_SedeAmm

		On Error Resume Next
		rrcd4!DValuta = 0
		rrcd4!AValuta = 0
		If rrcd4!idvaluta = 1001 Then
			rrcd4!ImportoDepositi = rrcd4!EuroDepositi
			rrcd4!ImportoPrelievi = rrcd4!EuroPrelievi
		End If
		rrcd4!DValuta = rrcd4!ImportoDepositi * 0
		rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
		rrcd4!DareRendiconto = rrcd4!ImportoDepositi * F_TassoRendiconto(StringaValuta(rrcd4!idvaluta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
		rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * F_TassoRendiconto(StringaValuta(rrcd4!idvaluta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
		rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
		rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!idvaluta), rrcd4!DataReport, rrcd4!idprogettorendiconto)

		' Under Resume Next, a failure here does not stop the close, the P_AggiornaLoco call or
		' the flag set after it.
		rrcd4.Update()
		rrcd4.Close()
		Numerotransazione_S.Text = Numerotransazione
		'Dolibarr
		P_AggiornaLoco(Numerotransazione, Id_SedeGlobale)
		'Dolibarr
		salvataggio_pn = True
L0:
		On Error Resume Next
		' The recordset was already closed above; any error from closing it again is skipped by
		' Resume Next.
		rrcd4.Close()
		Exit Sub
		MsgBox(Err.Description)
		Resume L0

	End Sub

End Class
