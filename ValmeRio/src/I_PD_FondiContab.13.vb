' Posts a fund transfer between two reporting projects as four double-entry rows in partitadoppia,
' grouped under two transaction numbers. The first pair uses currency PD_ValCr and reporting
' project PD_ProgRDiv: a withdrawal row on the account returned by F_ContoPrestitiAProgetti and a
' deposit row on the account stored in TabellaContiUtiliTransfersHq. The second pair uses PD_Val
' and PD_ProgR and swaps the accounts, so the withdrawal is on the table account and the deposit
' on the other. Amounts and dates come from I_PD_Fondi text boxes, and each issued number is
' written back to that form. NrInizio and NrFine hold the two numbers until P_AggiornaLocoSerie
' receives them. PD_SedeAmmDiv and PD_SedeAmm may be filled in along the way and stay set after
' the call.
Imports ADODB

Partial Module I_PD_FondiContab
    ''' <summary>
    ''' All four rows go through the single recordset rrcd4, opened once on an empty selection and
    ''' extended with AddNew/Update, so the rows are written in order. Each row repeats the same
    ''' steps: set the header fields, set the amounts by currency, move negative amounts to the
    ''' opposite side, fill the sites, then derive the reporting amounts from a rate.
    ''' </summary>
    Public Sub CNGCLggCambioStorni()
        ' Every error from here on is skipped and execution continues, so a failed lookup or
        ' assignment leaves that field at whatever it held and the remaining rows are still
        ' written.
        On Error Resume Next

        Dim AppAppNumTrans As Double
        ' Nothing is posted when both reporting projects are the same.
        If PD_ProgRDiv = PD_ProgR Then Exit Sub

        ' Only the idconto column of the row with id 1 is used; it becomes the account of the
        ' second and third rows.
        rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim TransferInConto As Double = rrcd0.Fields("idconto").Value
        rrcd0.Close()
        Dim TransferReceivedInConto As Double = F_ContoPrestitiAProgetti()

        ' The competence site of the PD_ProgRDiv side is refreshed only for project ids above
        ' 10000001, the same threshold the rows use below.
        If Not IsNt(PD_ProgRDiv) And PD_ProgRDiv > 10000001 Then
            PD_SedeComDiv = Sede_progetto(PD_ProgRDiv)
        End If
        ' CNGCC_Received keeps the net transferred text, which is used as the euro amount of rows
        ' 1, 2 and 4.
        CNGCC_Received = I_PD_Fondi.CNGCNetTransferred.Text
        ' The rate text must be numeric or the routine stops before any number is issued or any
        ' row is written.
        If Not IsNumeric(I_PD_Fondi.CNGCExchangeRate_C.Text) Then
            Exit Sub
        End If

        ' The first transaction number, as left in AppAppNumTrans, is shown to the user and
        ' written to the form, and NrInizio is read back from that text box.
        AggiornaProgressivoPrimaNota(AppAppNumTrans)
        MsgBox(S_InfoRcdNr() & AppAppNumTrans)
        I_PD_Fondi.CNGCNumTrGcC.Text = AppAppNumTrans
        NrInizio = CDbl(I_PD_Fondi.CNGCNumTrGcC.Text)

        ' The filter idtransazione = 0 is there so the recordset opens for appending rows rather
        ' than for editing existing ones.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' Every row is booked on project 10000001. The reporting project goes in
        ' idprogettorendiconto instead.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = TransferReceivedInConto
        ' IdGruppo is derived from the account just set, so the account must be assigned first.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        ' Zeroing all four amounts first means that only the branch below decides which side
        ' carries a value.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' With currency id 1001 the gross amount goes to the euro withdrawal field and the local
        ' field stays 0. Otherwise the gross amount is the local withdrawal and the received
        ' amount is its euro counterpart.
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.CNGCgrossbirr.Text
            rrcd4.Fields("europrelievi").Value = CNGCC_Received
        Else
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.CNGCgrossbirr.Text
        End If

        ' A negative amount is moved to the opposite side as a positive value. For example,
        ' importoprelievi = -50 becomes importodepositi = 50 with importoprelievi = 0. Local and
        ' euro pairs are handled separately.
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
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = AppAppNumTrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        ' Project ids above 10000001 take their competence site from F_SedeProgetto, and smaller
        ' ids fall back to PD_SedeComDiv.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        End If
        ' When no administrative site is set yet, it inherits this row's competence site, and the
        ' module variable keeps that value for the following rows.
        If IsNt(PD_SedeAmmDiv) Then
            PD_SedeAmmDiv = rrcd4.Fields("IdSedeCompetenza").Value
        End If

        On Error Resume Next

        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency id 1001 the local amount fields are overwritten with the euro ones, so both
        ' pairs hold the same figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        ' Multiplying by 0 always leaves DValuta and AValuta at 0.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        Dim RendAppCambioReport2 As Decimal
        ' The rate depends on the row's currency, report date and reporting project. Row 2 shares
        ' all three, so it reuses this value.
        RendAppCambioReport2 = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' Reporting amounts are the local amounts times the rate, and TassoCambio stores the
        ' reciprocal. For example, a withdrawal of 1000 at rate 0.02 gives AvereRendiconto 20 and
        ' TassoCambio 50.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * RendAppCambioReport2
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * RendAppCambioReport2
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / RendAppCambioReport2
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' The second row mirrors the first on the table account, on the deposit side, with the
        ' same transaction number.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = TransferInConto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.CNGCgrossbirr.Text
            rrcd4.Fields("eurodepositi").Value = CNGCC_Received
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.CNGCgrossbirr.Text
        End If

        ' The withdrawal fields are cleared again before the sign checks, so this row can only
        ' turn to the withdrawal side through a negative deposit.
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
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
        rrcd4.Fields("numerotransazione").Value = AppAppNumTrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        End If
        If IsNt(PD_SedeAmmDiv) Then
            PD_SedeAmmDiv = rrcd4.Fields("IdSedeCompetenza").Value
        End If


        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * RendAppCambioReport2
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * RendAppCambioReport2
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / RendAppCambioReport2
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' A second transaction number is issued for the PD_Val / PD_ProgR pair. Reading it back
        ' from the text box makes NrFine match what the form shows.
        AggiornaProgressivoPrimaNota(AppAppNumTrans)
        MsgBox(S_InfoRcdNr() & AppAppNumTrans)
        I_PD_Fondi.CNGCNumTrGcS.Text = AppAppNumTrans
        AppAppNumTrans = CDbl(I_PD_Fondi.CNGCNumTrGcS.Text)
        NrFine = AppAppNumTrans

        ' The third row books the withdrawal on the table account under PD_Val and PD_ProgR, and
        ' it does not set Spunta, Correzione, ReportLocked or EtsLocked.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = TransferInConto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The local withdrawal is the amount in currency unless PD_Val is 1001. In that case it
        ' stays 0 until it is copied from the euro field below.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.CNGCAmountInCurrency.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' The euro withdrawal here comes straight from the net transferred text rather than from
        ' CNGCC_Received, which holds the same text.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.CNGCNetTransferred.Text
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
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = AppAppNumTrans
        ' This pair uses PD_ProgR, PD_SedeCom and PD_SedeAmm instead of the Div variables of the
        ' first pair.
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        On Error Resume Next
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If

        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' A separate rate is looked up for the second pair because its currency and reporting
        ' project can differ. Row 4 reuses it.
        Dim RendAppCambioReport3 As Decimal
        RendAppCambioReport3 = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * RendAppCambioReport3
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * RendAppCambioReport3
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / RendAppCambioReport3
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' The fourth row balances the third: it is a deposit on the F_ContoPrestitiAProgetti
        ' account with the same transaction number.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = TransferReceivedInConto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.CNGCAmountInCurrency.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro deposit equals the euro withdrawal of row 3, since both come from the net
        ' transferred text.
        rrcd4.Fields("eurodepositi").Value = CNGCC_Received
        rrcd4.Fields("europrelievi").Value = 0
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
        rrcd4.Fields("numerotransazione").Value = AppAppNumTrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If

        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' As in the other rows, currency id 1001 makes the local amounts copies of the euro ones
        ' before the reporting amounts are derived.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * RendAppCambioReport3
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * RendAppCambioReport3
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / RendAppCambioReport3
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
fine:
        ' Rows 1 to 4 are written by this point, and the shared recordsets are released through
        ' Close_rrcd.
        Call Close_rrcd()
        ' P_AggiornaLocoSerie receives the first and second transaction numbers together with the
        ' current site.
        P_AggiornaLocoSerie(NrInizio, NrFine, Id_SedeGlobale)
        ' Both numbers are reset so a later call does not find stale values.
        NrInizio = 0
        NrFine = 0
        Exit Sub
        MsgBox(Err.Description)
        Resume fine
    End Sub
End Module
