' Posts one supplier payment, the current row of rrcdPag, as double-entry rows in partitadoppia,
' all under one transaction number from AggiornaProgressivoPrimaNota. LggRegistra first settles
' the sede, the number and a reference string, then derives net and gross amounts from the
' payment's gross and withholding fields. It writes either one account row or three, the three
' only when the payment is manual and its two accounts differ, and then always one bank row. Each
' row is normalised so that no amount column stays negative, and each is valued at the report
' rate. The rows are committed together and P_AggiornaLoco runs only after the commit; an error
' rolls everything back and skips it.
Imports ADODB


Partial Friend Class PagamentiEmissione2
	Inherits System.Windows.Forms.Form
	
	Private Sub LggRegistra()
		
		Dim sconto_ant As Boolean
		Dim nrInvestimento As Double
		Dim totsconti_ant As Double
		Dim CambioData As Double
		Dim imponibileLordo As Boolean
		Dim ImponibileLordoVal As Boolean
		Dim PagAnticipato As Double
		Dim mRef As String
		Dim perc_sconto_ant As Double
		Dim mCausale As String
		Dim mProgetto As String
		Dim mconto As Double
		Dim Riferimento_inc As String
		Dim NPR As String
		Dim RefAgr As String
		Dim Tot As Double
		Dim PrimoConto As Double
		Dim SecondoConto As Double
		Dim ValutaDet As Double
		Dim TassoDocumento As Double
		Dim ValutaIso As String
		Dim ValutaStringa As String
		Dim sedePerInvestimento As Double
		Dim sedePerAmministrazione As Double
		Dim ValutaDocumento As Double
		Dim tmpTassoRendiconto As Double
		Dim ImportoValuta As Decimal
		Dim ImportoEuro As Decimal
		Dim IvaVal As Decimal
		Dim EuroVal As Decimal
		Dim ImportoVal As Decimal
		Dim InTrans As Boolean
		On Error GoTo Errore
		
		' Id_SedeGlobale feeds the reference, idsede, IdSedeAmm and the final P_AggiornaLoco call,
		' so IdSedeGlobal() is called before any of them whenever IsNothing.IsNt holds for it.
		If IsNothing.IsNt(Id_SedeGlobale) Then
			IdSedeGlobal()
		End If
		
		' iii becomes the transaction number of every row below and part of the reference string;
		' it is read only after this call, so the call must stay first.
		Call AggiornaProgressivoPrimaNota(iii)
		NrLggPag = iii
		' NrInizio is set only while IsNothing.IsNt holds for it, and NrNrFine on every call, so
		' across payments posted one after another they hold the first and the last number used.
		If IsNothing.IsNt(NrInizio) Then
			NrInizio = iii
		End If
		NrNrFine = iii
		nrInvestimento = rrcdPag.Fields("idprogettorendiconto").Value
		' The competence sede comes from the project, except that project 10000001 takes the
		' current sede instead of Sede_progetto's result.
		sedePerInvestimento = Sede_progetto(nrInvestimento)
		If nrInvestimento = 10000001 Then
			sedePerInvestimento = Id_SedeGlobale
		End If
		mCausale = rrcdPag.Fields("Description").Value
		mconto = rrcdPag.Fields("idFornitore").Value
		' Without a description the text is built from the supplier's name, taken from
		' idFornitore, and cut to 60 characters; a 70-character result keeps its first 60.
		If IsNothing.IsNt(mCausale) Then
			mCausale = "Pag.Fatt." & F_NomeAn(mconto)
			mCausale = Strings.Left(mCausale, 60)
		End If
		NPR = ""
		' The reference joins the supplier id padded by FormatIntZero to 10, the year, month and
		' day right-aligned by RSet with spaces, iii padded to 10 and the sede padded to 3; month
		' 3 and day 9 become " 3" and " 9", not "03" and "09".
		NPR = FormatIntZero(rrcdPag.Fields("idFornitore").Value, 10, "0")
		NPR = NPR & RSet(Year(rrcdPag.Fields("DataPresentazione").Value), 4)
		NPR = NPR & RSet(Month(rrcdPag.Fields("DataPresentazione").Value), 2)
		NPR = NPR & RSet(Day(rrcdPag.Fields("DataPresentazione").Value), 2)
		NPR = NPR & FormatIntZero(iii, 10, "0")
		NPR = NPR & FormatIntZero(Id_SedeGlobale, 3, "0")
		PGRefNr = NPR
		
		Riferimento_inc = PGRefNr
		
		' ImportoEuro and ImportoVal keep the gross values, while ImportoValuta and EuroVal drop
		' the withholding; gross 1000 with withholding 200 gives 1000 gross and 800 net in each
		' pair.
		ImportoValuta = ImportoAddebitoLordo()
		ImportoEuro = ImportoValuta
		If Not IsDBNull(rrcdPag.Fields("ImportoRitenuta").Value) Then
			ImportoValuta = ImportoValuta - ImportoRitenuta()
		End If
		
		EuroVal = ImportoAddebitoLordoVal()
		ImportoVal = EuroVal
		' The currency pair is reduced on the same null check of ImportoRitenuta, so both pairs
		' are net or both stay gross.
		If Not IsDBNull(rrcdPag.Fields("ImportoRitenuta").Value) Then
			EuroVal = EuroVal - ImportoRitenutaVal()
		End If
		
		' This recordset is opened only to append rows with AddNew. Every row of one payment goes
		' through it, and it is closed before the counters are updated. The rows are written in one
		' transaction, so a failing row leaves none of them.
		cn.BeginTrans()
		' InTrans records that BeginTrans has run, so the handler rolls back only a transaction
		' that was opened and not yet committed.
		InTrans = True
		rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		' This first row takes its dates, sede fields and number from the payment and iii; its
		' account and amount fields are filled in whichever branch follows, and Update is called
		' inside that branch.
		rrcd4.AddNew()
		rrcd4.Fields("dataTransazione").Value = rrcdPag.Fields("DataPresentazione").Value
		rrcd4.Fields("dataFattura").Value = rrcdPag.Fields("DataPresentazione").Value
		rrcd4.Fields("DataReport").Value = rrcdPag.Fields("DataPresentazione").Value
		rrcd4.Fields("NumerofatturaAcquisto").Value = ""
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("idprogettorendiconto").Value = rrcdPag.Fields("idprogettorendiconto").Value
		rrcd4.Fields("IdSedeCompetenza").Value = sedePerInvestimento
		rrcd4.Fields("IdSedeAmm").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = iii
		PrimoConto = rrcdPag.Fields("idContoF").Value
		SecondoConto = rrcdPag.Fields("idContoD").Value
		' IsoValuta on every row is the project's report currency, while the rate below is looked
		' up from the payment's own currency in ValutaStringa.
		ValutaIso = F_ValutaIso(F_ValutaReport(nrInvestimento))
		ValutaStringa = StringaValuta(rrcdPag.Fields("IdValuta").Value)
		' The rate is taken at the date in TextBox2, not at DataPresentazione. If TextBox2 does
		' not hold a date, CDate raises and no row is written.
		tmpTassoRendiconto = F_TassoRendiconto(ValutaStringa, CDate(TextBox2.Text), nrInvestimento)
		' Not binds before Or, so the single-row path runs when Manuale is anything but 1 or when
		' idContoF equals idContoD; only a manual payment with two different accounts takes the
		' three-row path.
		If Not rrcdPag.Fields("Manuale").Value = 1 Or PrimoConto = SecondoConto Then
			' PrimoConto is debited with the net amounts, which matches the net credit on the bank
			' row written after the branch.
			rrcd4.Fields("idContatto").Value = rrcdPag.Fields("idFornitore").Value
			rrcd4.Fields("idconto").Value = PrimoConto
			rrcd4.Fields("IdGruppo").Value = Conto_Collegato(PrimoConto)
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idPagamento").Value = 0
			rrcd4.Fields("IdValuta").Value = rrcdPag.Fields("IdValuta").Value
			rrcd4.Fields("Description").Value = mCausale
			rrcd4.Fields("Ref_Nr").Value = Riferimento_inc
			rrcd4.Fields("NrPr").Value = ""
			rrcd4.Fields("Quantita").Value = 0
			rrcd4.Fields("IdProgettoAdmin").Value = 0
			rrcd4.Fields("importodepositi").Value = EuroVal
			rrcd4.Fields("importoprelievi").Value = 0
			rrcd4.Fields("eurodepositi").Value = ImportoValuta
			rrcd4.Fields("europrelievi").Value = 0
			
			' These four checks move any negative amount to the opposite column as a positive
			' value: eurodepositi -50 becomes europrelievi 50 and eurodepositi 0. Both prelievi
			' are 0 here, so only the deposit checks can act on this row.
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
			rrcd4.Fields("Spunta").Value = 0
			rrcd4.Fields("definito").Value = 0
			rrcd4.Fields("Correzione").Value = 0
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			' For IdValuta 1001 the currency columns are replaced by the normalised euro columns,
			' so EuroVal is overwritten and both pairs carry ImportoValuta.
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			' Report values are the currency columns times the rate, and TassoCambio holds its
			' inverse: importodepositi 100 at rate 1.25 gives Darerendiconto 125 and TassoCambio
			' 0.8.
			rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tmpTassoRendiconto
			rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tmpTassoRendiconto
			rrcd4.Fields("IsoValuta").Value = ValutaIso
			rrcd4.Fields("TassoCambio").Value = 1 / tmpTassoRendiconto
			rrcd4.Update()
		Else
			' Three rows follow: SecondoConto debited gross, PrimoConto debited net, PrimoConto
			' credited gross. With the bank credit, debits and credits both total gross plus net:
			' 1000 and 800 give 1800 on each side.
			rrcd4.Fields("idContatto").Value = rrcdPag.Fields("idFornitore").Value
			rrcd4.Fields("idconto").Value = SecondoConto
			rrcd4.Fields("IdGruppo").Value = Conto_Collegato(SecondoConto)
			' Only this row takes its project from Progetto_Collegato(SecondoConto); every other
			' row uses 10000001.
			rrcd4.Fields("idprogetto").Value = Progetto_Collegato(SecondoConto)
			rrcd4.Fields("idPagamento").Value = 0
			rrcd4.Fields("IdValuta").Value = rrcdPag.Fields("IdValuta").Value
			rrcd4.Fields("Description").Value = mCausale
			rrcd4.Fields("Ref_Nr").Value = Riferimento_inc
			rrcd4.Fields("NrPr").Value = ""
			rrcd4.Fields("Quantita").Value = 0
			rrcd4.Fields("IdProgettoAdmin").Value = 0
			' Gross amounts go here, while the next row uses the net pair.
			rrcd4.Fields("importodepositi").Value = ImportoVal
			rrcd4.Fields("importoprelievi").Value = 0
			rrcd4.Fields("eurodepositi").Value = ImportoEuro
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
			
			rrcd4.Fields("Spunta").Value = 0
			rrcd4.Fields("definito").Value = 0
			rrcd4.Fields("Correzione").Value = 0
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tmpTassoRendiconto
			rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tmpTassoRendiconto
			rrcd4.Fields("IsoValuta").Value = ValutaIso
			rrcd4.Fields("TassoCambio").Value = 1 / tmpTassoRendiconto
			rrcd4.Update()
			
			' Second of the three rows, the net debit on PrimoConto, filled field by field like
			' the single-row path.
			rrcd4.AddNew()
			rrcd4.Fields("dataTransazione").Value = rrcdPag.Fields("DataPresentazione").Value
			rrcd4.Fields("dataFattura").Value = rrcdPag.Fields("DataPresentazione").Value
			rrcd4.Fields("DataReport").Value = rrcdPag.Fields("DataPresentazione").Value
			rrcd4.Fields("NumerofatturaAcquisto").Value = ""
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("idprogettorendiconto").Value = rrcdPag.Fields("idprogettorendiconto").Value
			rrcd4.Fields("IdSedeCompetenza").Value = sedePerInvestimento
			rrcd4.Fields("IdSedeAmm").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = iii
			rrcd4.Fields("idContatto").Value = rrcdPag.Fields("idFornitore").Value
			rrcd4.Fields("idconto").Value = PrimoConto
			rrcd4.Fields("IdGruppo").Value = Conto_Collegato(PrimoConto)
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idPagamento").Value = 0
			rrcd4.Fields("IdValuta").Value = rrcdPag.Fields("IdValuta").Value
			rrcd4.Fields("Description").Value = mCausale
			rrcd4.Fields("Ref_Nr").Value = Riferimento_inc
			rrcd4.Fields("NrPr").Value = ""
			rrcd4.Fields("Quantita").Value = 0
			rrcd4.Fields("IdProgettoAdmin").Value = 0
			rrcd4.Fields("importodepositi").Value = EuroVal
			rrcd4.Fields("importoprelievi").Value = 0
			rrcd4.Fields("eurodepositi").Value = ImportoValuta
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
			rrcd4.Fields("Spunta").Value = 0
			rrcd4.Fields("definito").Value = 0
			rrcd4.Fields("Correzione").Value = 0
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tmpTassoRendiconto
			rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tmpTassoRendiconto
			rrcd4.Fields("IsoValuta").Value = ValutaIso
			rrcd4.Fields("TassoCambio").Value = 1 / tmpTassoRendiconto
			rrcd4.Update()
			
			' Third row, the gross credit on PrimoConto; against the net debit above it leaves the
			' withholding as a credit, e.g. 1000 credited and 800 debited leaves 200.
			rrcd4.AddNew()
			rrcd4.Fields("dataTransazione").Value = rrcdPag.Fields("DataPresentazione").Value
			rrcd4.Fields("dataFattura").Value = rrcdPag.Fields("DataPresentazione").Value
			rrcd4.Fields("DataReport").Value = rrcdPag.Fields("DataPresentazione").Value
			rrcd4.Fields("NumerofatturaAcquisto").Value = ""
			rrcd4.Fields("idsede").Value = Id_SedeGlobale
			rrcd4.Fields("idprogettorendiconto").Value = rrcdPag.Fields("idprogettorendiconto").Value
			rrcd4.Fields("IdSedeCompetenza").Value = sedePerInvestimento
			rrcd4.Fields("IdSedeAmm").Value = Id_SedeGlobale
			rrcd4.Fields("numerotransazione").Value = iii
			rrcd4.Fields("idContatto").Value = rrcdPag.Fields("idFornitore").Value
			rrcd4.Fields("idconto").Value = PrimoConto
			rrcd4.Fields("IdGruppo").Value = Conto_Collegato(PrimoConto)
			rrcd4.Fields("idprogetto").Value = 10000001
			rrcd4.Fields("idPagamento").Value = 0
			rrcd4.Fields("IdValuta").Value = rrcdPag.Fields("IdValuta").Value
			rrcd4.Fields("Description").Value = mCausale
			rrcd4.Fields("Ref_Nr").Value = Riferimento_inc
			rrcd4.Fields("NrPr").Value = ""
			rrcd4.Fields("Quantita").Value = 0
			rrcd4.Fields("IdProgettoAdmin").Value = 0
			' This row credits the gross amounts: ImportoVal in importoprelievi, ImportoEuro in europrelievi.
			rrcd4.Fields("importodepositi").Value = 0
			rrcd4.Fields("importoprelievi").Value = ImportoVal
			rrcd4.Fields("eurodepositi").Value = 0
			rrcd4.Fields("europrelievi").Value = ImportoEuro
			
			' For IdValuta 1001 the gross euro value is put in importoprelievi before the sign
			' checks; the later copy from the euro columns repeats this once they are normalised.
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = 0
				rrcd4.Fields("importoprelievi").Value = ImportoEuro
			End If
			' On this credit row the prelievi checks are the ones that can act: europrelievi -1000
			' turns into eurodepositi 1000.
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
			rrcd4.Fields("Spunta").Value = 0
			rrcd4.Fields("definito").Value = 0
			rrcd4.Fields("Correzione").Value = 0
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tmpTassoRendiconto
			rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tmpTassoRendiconto
			rrcd4.Fields("IsoValuta").Value = ValutaIso
			rrcd4.Fields("TassoCambio").Value = 1 / tmpTassoRendiconto
			rrcd4.Update()
			
		End If
		
		' The bank row is written on both paths: idBanca is credited with the net amounts and
		' carries no contact.
		rrcd4.AddNew()
		rrcd4.Fields("dataTransazione").Value = rrcdPag.Fields("DataPresentazione").Value
		rrcd4.Fields("dataFattura").Value = rrcdPag.Fields("DataPresentazione").Value
		rrcd4.Fields("DataReport").Value = rrcdPag.Fields("DataPresentazione").Value
		rrcd4.Fields("NumerofatturaAcquisto").Value = ""
		rrcd4.Fields("idsede").Value = Id_SedeGlobale
		rrcd4.Fields("idprogettorendiconto").Value = rrcdPag.Fields("idprogettorendiconto").Value
		rrcd4.Fields("IdSedeCompetenza").Value = sedePerInvestimento
		rrcd4.Fields("IdSedeAmm").Value = Id_SedeGlobale
		rrcd4.Fields("numerotransazione").Value = iii
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("idconto").Value = rrcdPag.Fields("idBanca").Value
		' IdGruppo is read back from the idconto just assigned, so these two assignments must keep
		' this order.
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		rrcd4.Fields("idprogetto").Value = 10000001
		rrcd4.Fields("idPagamento").Value = 0
		rrcd4.Fields("IdValuta").Value = rrcdPag.Fields("IdValuta").Value
		rrcd4.Fields("Description").Value = mCausale
		rrcd4.Fields("Ref_Nr").Value = Riferimento_inc
		rrcd4.Fields("NrPr").Value = ""
		rrcd4.Fields("Quantita").Value = 0
		rrcd4.Fields("IdProgettoAdmin").Value = 0
		rrcd4.Fields("importodepositi").Value = 0
		' The net pair is credited here, so this row balances the net debit on PrimoConto in
		' either branch.
		rrcd4.Fields("importoprelievi").Value = EuroVal
		rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = ImportoValuta
		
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
		
		rrcd4.Fields("Spunta").Value = 0
		rrcd4.Fields("definito").Value = 0
		rrcd4.Fields("Correzione").Value = 0
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tmpTassoRendiconto
		rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tmpTassoRendiconto
		rrcd4.Fields("IsoValuta").Value = ValutaIso
		rrcd4.Fields("TassoCambio").Value = 1 / tmpTassoRendiconto
		rrcd4.Update()
		
		' InTrans is cleared right after the commit so that a later error cannot roll back a
		' transaction already committed.
		rrcd4.Close()
		cn.CommitTrans()
		InTrans = False
		' This runs after the recordset is closed, once every row for iii has been written.
		Call P_AggiornaLoco(iii, Id_SedeGlobale)
		Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
		
Errore: 
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		
		' After an error has been shown, the rows already written for iii are rolled back, no
		' further row is written and the counters are not updated.
		If rrcd4.State = ObjectStateEnum.adStateOpen Then
			' A row left half-filled by AddNew is cancelled before Close, which lets the recordset
			' close cleanly before the rollback.
			If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		If InTrans Then cn.RollbackTrans()
		Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
	End Sub
End Class
