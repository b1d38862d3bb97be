' Posts one transfer as a two-line double-entry record in the partitadoppia table and then passes
' the new transaction number to P_AggiornaLoco. The date and the two exchange-rate fields are
' checked first, and a transaction number is taken from AggiornaProgressivoPrimaNota. The first
' line goes to C_ContoTransfers on the deposit side and the second to C_contobanca on the
' withdrawal side. Both lines use the shared recordset rrcd4 and the same transaction number. On
' any error, the pending row is dropped, rrcd4 is closed and the error is raised again to the
' caller.
Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

	Private Sub AggLgg_CambioScarica()

		Dim Numerotransazione As Double
		Dim bank As New ADODB.Recordset
		C_bank = 0
		' C_SedeC is only refreshed for a project above 10000001; otherwise it keeps whatever
		' value it already had, and both lines use it as their competence site.
		If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
			C_SedeC = Sede_progetto(C_ProgettoRendiconto)
		End If
		' From here on, a runtime error such as CDate failing on unparseable date text jumps to
		' MakeErr, which only closes rrcd4 if it is already open.
		On Error GoTo MakeErr
		Id_Progetto = C_ProgettoRendiconto

		' If this check fails, focus goes back to the date field and nothing is written.
		If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
		Else
			Iddate.Focus()
			Exit Sub
		End If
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
		' A non-numeric rate in either field ends the call silently, before any transaction number
		' is taken or any row is written.
		If IsNumeric(ExchangeRate.Text) = False Then
			Exit Sub
		End If
		If IsNumeric(ExchangeRate_C.Text) = False Then
			Exit Sub
		End If
		' Numerotransazione is read back after this call, shown to the user and stamped on both
		' lines, so both rows share one number.
		Call AggiornaProgressivoPrimaNota(Numerotransazione)
		Numerotransazione_S.Text = Numerotransazione
		MsgBox(S_InfoRcdNr & Numerotransazione)
		' The filter idtransazione = 0 is only used to open rrcd4 with a keyset, pessimistic
		' cursor so that AddNew can append rows.
		TblOutput = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rrcd4.AddNew()
		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("dataTransazione").Value = Iddate.Text
		rrcd4.Fields("dataFattura").Value = Iddate.Text
		rrcd4.Fields("Description").Value = Descrizione.Text
		rrcd4.Fields("Ref_Nr").Value = ""
		rrcd4.Fields("idconto").Value = C_ContoTransfers
		rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = Iddate.Text
		rrcd4.Fields("DataFattura").Value = Iddate.Text
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = 0
		' A foreign currency (code above 1001) books Importo_cambiato in local currency; for code
		' 1001 or lower the local amounts stay zero here and are filled below from the euro
		' amounts.
		If C_ValutaSC > 1001 Then ' segno - importo 
			rrcd4.Fields("importodepositi").Value = Importo_cambiato
			rrcd4.Fields("importoprelievi").Value = 0
		Else

			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = 0

		End If
		rrcd4.Fields("eurodepositi").Value = Parziale_Euro_Cambiato
		rrcd4.Fields("europrelievi").Value = 0
		' Sign normalisation keeps each column non-negative: a deposit of -250 becomes a
		' withdrawal of 250 and a deposit of 0. Because the moved value is already positive, the
		' next check does not swap it back.
		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
			rrcd4.Fields("importodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
			rrcd4.Fields("europrelievi").Value = 0
		End If

		rrcd4.Fields("IdValuta").Value = C_ValutaSC
		rrcd4.Fields("Definito").Value = True
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = Numerotransazione
		rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
		' The competence site comes from the project only for projects above 10000001; otherwise
		' the previously resolved C_SedeC is used.
		If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
			rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
		Else
			rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
		End If

		' An unset administrative site defaults to C_SedeC, and the assignment persists beyond
		' this call.
		If IsNothing.IsNt(C_SedeAmm) Then
			C_SedeAmm = C_SedeC
		End If
		rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
		On Error GoTo MakeErr
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		' For currency 1001 the local columns mirror the euro columns. For example,
		' Parziale_Euro_Cambiato = 100 gives eurodepositi 100, so importodepositi also becomes
		' 100.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		' Report amounts are the local amounts times the report rate, and TassoCambio stores its
		' inverse. With importodepositi 200 and a rate of 0.5, Darerendiconto is 100 and
		' TassoCambio is 2.
		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		' The first line is saved before the second AddNew, so a failure on the second line leaves
		' the first one already written.
		rrcd4.Update()
		' The second line books the same transaction against the bank account, with the amounts on
		' the opposite side.
		rrcd4.AddNew()
		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("dataTransazione").Value = Iddate.Text
		rrcd4.Fields("dataFattura").Value = Iddate.Text
		rrcd4.Fields("Description").Value = Descrizione.Text
		rrcd4.Fields("Ref_Nr").Value = ""
		rrcd4.Fields("idconto").Value = C_contobanca
		rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("DataReport").Value = Iddate.Text
		rrcd4.Fields("DataFattura").Value = Iddate.Text
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("IdValuta").Value = C_ValutaSC
		rrcd4.Fields("Definito").Value = True


		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("importoprelievi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = 0
		If C_ValutaSC > 1001 Then ' segno - importo 
			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = Importo_cambiato
		Else

			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = 0
		End If

		' Forcing deposits to zero leaves the withdrawal side as the only possible side before
		' normalisation. Only a negative amount would then move back to deposits.
		rrcd4.Fields("importodepositi").Value = 0
		rrcd4.Fields("eurodepositi").Value = 0

		' The euro amount is booked as a withdrawal, mirroring the euro deposit on the first line.
		rrcd4.Fields("europrelievi").Value = Parziale_Euro_Cambiato

		If rrcd4.Fields("importodepositi").Value < 0 Then
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
			rrcd4.Fields("importodepositi").Value = 0
		End If
		If rrcd4.Fields("importoprelievi").Value < 0 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
			rrcd4.Fields("importoprelievi").Value = 0
		End If
		If rrcd4.Fields("eurodepositi").Value < 0 Then
			rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
			rrcd4.Fields("eurodepositi").Value = 0
		End If
		If rrcd4.Fields("europrelievi").Value < 0 Then
			rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
			rrcd4.Fields("europrelievi").Value = 0
		End If

		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = Numerotransazione
		rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
		If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
			rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
		Else
			rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
		End If

		If IsNothing.IsNt(C_SedeAmm) Then
			C_SedeAmm = C_SedeC
		End If
		rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
		On Error GoTo MakeErr
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
		rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
		rrcd4.Update()
		' rrcd4 must be closed before a later call can open it again.
		rrcd4.Close()

		Numerotransazione_S.Text = Numerotransazione
		' This runs only after both lines have been saved and the recordset has been closed.
		P_AggiornaLoco(Numerotransazione, Id_SedeGlobale)
L0:
		Exit Sub
MakeErr:
		' The error goes back to Command1_Click, which shows it and stops the remaining postings.
		Dim nErrScarica As Integer = Err.Number
		Dim sErrScarica As String = Err.Description
		If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
			' Cancelling the pending AddNew keeps a half-filled row from being saved, and closing
			' lets rrcd4 be reopened on the next attempt.
			If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		' The error is raised again with its original number and description.
		Err.Raise(nErrScarica, , sErrScarica)
	End Sub


End Class
