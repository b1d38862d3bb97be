' Posts a correction for a transfer from headquarters as double-entry rows in the partitadoppia
' table. It reads the gross amount, the bank charges, the exchange rate and the transferred amount
' from the form, and works out the net amount received and the bank-charge difference in report
' currency. From those it writes an accrual row on the transfers account and a payment row on the
' bank account. A third row on the expense account is written only when a numeric bank charge was
' entered. All rows share one transaction number and the recordset rrcd4, and afterwards
' P_AggiornaLoco is called. The form-level values C_received, C_Transferred, C_bank and C_SedeAmm1
' carry the derived amounts and seats from the calculation into every row.
Partial Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_Lgg_C()
        ' Only project ids above 10000001 replace the competence seat; otherwise the seat already
        ' held in C_SedeCompetenza_C is kept and reused for every row below.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If
        ' A non-numeric rate stops the routine before anything is computed or written.
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
        ' For currency id 1001 the rate is forced to 1, so the division below leaves the received
        ' amount unchanged.
        If C_ValutaC = 1001 Then ExchangeRate_C.Text = 1
        ' Net received equals gross minus bank charges, with blank charges counting as zero; for
        ' example, gross 10000 with charges 200 gives 9800.
        received.Text = CDbl(grossbirr.Text) + 0 - (If(IsNt(Bankcharges.Text), 0, CDbl(Bankcharges.Text)) + 0)
        ' Continuing the example at rate 50, 9800 / 50 gives 196 received, and a transferred
        ' amount of 200 leaves C_bank at 4, the part lost to charges in report currency.
        C_received = CDbl(received.Text) / CDbl(ExchangeRate_C.Text)
        C_received = Math.Round(C_received, 2)
        C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text), 2)
        C_bank = C_Transferred - C_received
        ' With no charges entered, the received amount is taken as the full transferred amount, so
        ' no difference is booked.
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        ' For currency id 1001 the charge is recomputed as gross minus received, which is the
        ' local charge itself.
        If C_ValutaC = 1001 Then C_bank = CDbl(grossbirr.Text) + 0 - (CDbl(received.Text) + 0)
        Dim NumTrans As Double
        ' The transaction number must be numeric; no error handler is active yet, so a failure
        ' here leaves the routine before any row is written.
        NumTrans = CDbl(Numerotransazione_C.Text)
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The filter on idtransazione = 0 opens the table only as a target for AddNew; the keyset
        ' cursor with pessimistic locking allows the inserts and updates that follow.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers
        ' The group is derived from the account just assigned, so idconto must be set first.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        'Accrual
        rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        ' The accrual row withdraws the gross local amount and the transferred report-currency
        ' amount.
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = C_Transferred
        ' Each debit/credit column pair is kept non-negative: a negative value moves to the
        ' opposite column with its sign flipped, for example eurodepositi -5 becomes europrelievi
        ' 5 and eurodepositi 0.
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
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = NumTrans
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        ' Project ids above 10000001 take the competence seat of that project; others fall back to
        ' the seat computed at the start.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        ' A blank administrative seat defaults to the competence seat, and that value is then
        ' reused by the payment and charge rows.
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        ' From here any failing statement, including the Update, is skipped and execution
        ' continues with the next line.
        On Error Resume Next
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency id 1001 the local columns are overwritten with the report-currency amounts,
        ' so both pairs carry the same figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by zero means DValuta and AValuta always end as zero.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        'cambio valuta iso
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Debit and credit in reporting terms use the same rate, looked up from the currency code,
        ' the report date and the reporting project.
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        ' The stored rate is the reciprocal of the lookup; for example, a lookup of 0.02 is saved
        ' as 50.
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' This commits the accrual row, and the same recordset is then reused for the next AddNew.
        rrcd4.Update()
        'Payment
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The payment row deposits the net local amount on the bank account, balancing the gross
        ' withdrawal of the accrual row together with the charge row.
        rrcd4.Fields("importodepositi").Value = received.Text
        ' The payment line books the net received amount in report currency, matching its local
        ' deposit of the net received amount.
        rrcd4.Fields("eurodepositi").Value = C_received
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
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = NumTrans
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        ' These are cleared here and then recomputed from the final local amounts further down.
        rrcd4.Fields("Darerendiconto").Value = 0
        rrcd4.Fields("AvereRendiconto").Value = 0
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        'cambio valuta iso
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
        ' A blank or non-numeric charge skips the third row and jumps straight to closing the
        ' recordset.
        If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then GoTo 120
        'Bankcharges
        rrcd4.AddNew()
        ' Unlike the first two rows, the project comes from the expense account instead of the
        ' fixed id 10000001.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = "Bank service charge for Transfers from H.Q."
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        ' Only the charge row records C_Contatto as its administrative project.
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' Local charges are booked as a deposit on the expense account.
        rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        rrcd4.Fields("importoprelievi").Value = 0
        ' C_bank is the transferred-minus-received difference, 4 in the example above; a negative
        ' difference is moved to europrelievi by the sign check below.
        rrcd4.Fields("eurodepositi").Value = C_bank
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
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = NumTrans
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        'cambio valuta iso
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' This commits the charge row before the shared closing steps.
        rrcd4.Update()
120:    Close_rrcd()
        On Error Resume Next
        ' This runs on both paths, after the recordset is closed, with the same transaction number
        ' and seat written into every row.
        P_AggiornaLoco(NumTrans, Sede_Passaggio)
        Exit Sub
e:      MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
