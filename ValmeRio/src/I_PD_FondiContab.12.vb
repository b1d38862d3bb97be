' Posts a currency exchange of funds as one double-entry transaction in the partitadoppia table,
' working from the values typed into the I_PD_Fondi form. CNGCLggCambioCarica first derives the
' received, transferred and bank-charge amounts into the shared CNGCC_ fields. It then takes a
' transaction number and writes a withdrawal row on the transfers account, a deposit row on the
' bank account and, when bank charges are entered, a row on the expense account. All rows share
' that number, the form date, the currency PD_ValCr and one reporting rate, and P_AggiornaLoco
' gets the number once the recordset is closed.
Partial Module I_PD_FondiContab
    Public Sub CNGCLggCambioCarica()
        Dim ContaTrans As Double
        Dim a_tassoeur As Decimal
        Dim x As Double
        ' VB's And does not short-circuit, so both tests run; only project ids above 10000001
        ' replace PD_SedeComDiv, otherwise its earlier value is kept and used later for
        ' IdSedeCompetenza.
        If Not IsNt(PD_ProgRDiv) And PD_ProgRDiv > 10000001 Then
            x = Funzioni.Sede_progetto(PD_ProgRDiv)
            PD_SedeComDiv = x
        End If
        ' A non-numeric exchange rate stops here, before any amount is derived or any row is
        ' written.
        If Not IsNumeric(I_PD_Fondi.CNGCExchangeRate_C.Text) Then Exit Sub
        ' For currency id 1001 the rate is forced to 1, so received and transferred amounts are in
        ' the same units.
        If PD_ValCr = 1001 Then
            I_PD_Fondi.CNGCExchangeRate_C.Text = 1
        End If
        ' Adding 0 forces the text fields into numeric arithmetic; a blank charges field counts as
        ' zero, so received is gross minus charges.
        I_PD_Fondi.CNGCreceived.Text = I_PD_Fondi.CNGCgrossbirr.Text + 0 - (IIf(IsNt(I_PD_Fondi.CNGCBankcharges.Text), "0", I_PD_Fondi.CNGCBankcharges.Text) + 0)
        CNGCC_Received = I_PD_Fondi.CNGCreceived.Text / I_PD_Fondi.CNGCExchangeRate_C.Text
        CNGCC_Received = Math.Round(CNGCC_Received, 2)
        CNGCC_Transferred = Math.Round(CDbl(I_PD_Fondi.CNGCCambiatiInforEuro.Text), 2)
        ' Example: gross 1000, charges 50, rate 25 give received 950 / 25 = 38.00; with 40.00
        ' transferred, CNGCC_Bank is 2.00.
        CNGCC_Bank = CNGCC_Transferred - CNGCC_Received
        ' With no charges entered, the whole transferred amount counts as received and no charge
        ' difference is posted.
        If IsNt(I_PD_Fondi.CNGCBankcharges.Text) = True Then
            CNGCC_Received = CNGCC_Transferred
            CNGCC_Bank = 0
        End If
        If IsNt(I_PD_Fondi.CNGCBankcharges.Text) = True Then
            CNGCC_Received = CNGCC_Transferred
            CNGCC_Bank = 0
        End If
        If PD_ValCr = 1001 Then
            ' For currency 1001 the charge is taken from the local fields instead: gross 1000
            ' minus received 950 gives 50.
            CNGCC_Bank = I_PD_Fondi.CNGCgrossbirr.Text + 0 - (I_PD_Fondi.CNGCreceived.Text + 0)
        End If
        ' ContaTrans is read after this call and stamped as numerotransazione on every row, which
        ' groups the rows into one transaction.
        AggiornaProgressivoPrimaNota(ContaTrans)
        MsgBox(S_InfoRcdNr() & ContaTrans)
        I_PD_Fondi.CNGCNumTr_C.Text = ContaTrans
        ' The recordset is opened only as a target for AddNew; no row it returns is used.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' Only errors from here until the first On Error Resume Next reach Errore, which reports
        ' them and then runs the cleanup at Fine.
        On Error GoTo Errore
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = CNGCC_ContoTransfers
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        ' First row: the gross local amount leaves the transfers account, and the transferred
        ' amount is its euro side.
        rrcd4("importoprelievi").Value = I_PD_Fondi.CNGCgrossbirr.Text
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = CNGCC_Transferred
        ' Each negative amount moves to the opposite column as a positive one: importoprelievi
        ' -1000 becomes importodepositi 1000. Deposits are checked before withdrawals, so a moved
        ' value is never flipped back.
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("IdValuta").Value = PD_ValCr
        rrcd4("Definito").Value = True
        rrcd4("Spunta").Value = 0
        rrcd4("Correzione").Value = 0
        rrcd4("ReportLocked").Value = 0
        rrcd4("EtsLocked").Value = 0
        rrcd4("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4("numerotransazione").Value = ContaTrans
        rrcd4("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgRDiv
        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = PD_SedeComDiv
        End If
        ' A blank administrative seat falls back to the seat of competence, and the bank and
        ' charge rows reuse it.
        If IsNt(PD_SedeAmmDiv) Then PD_SedeAmmDiv = PD_SedeComDiv
        rrcd4("IdSedeAmm").Value = PD_SedeAmmDiv
        ' From here on this replaces the Errore handler, so a failing field write or Update is
        ' skipped and execution goes on.
        On Error Resume Next
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        ' For currency 1001 the local columns take the euro values after sign normalisation, so
        ' both pairs match.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        ' Multiplying by 0 always stores 0, the same as the line above.
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        ' The rate is fetched once, from this row's currency, date and reporting project, and
        ' reused by the later rows, which share all three.
        a_tassoeur = F_TassoPd(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * a_tassoeur
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * a_tassoeur
        rrcd4("IsoValuta").Value = C_valR
        ' Example: a_tassoeur 0.04 stores TassoCambio 25. A zero rate raises an error here, which
        ' Resume Next skips, leaving the field unset.
        rrcd4("TassoCambio").Value = 1 / a_tassoeur
        rrcd4("Dividi").Value = 1
        rrcd4.Update()
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = I_PD_Variabili.PD_ContoBancaC
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("IdValuta").Value = PD_ValCr
        rrcd4("Definito").Value = True
        rrcd4("Spunta").Value = 0
        rrcd4("Correzione").Value = 0
        rrcd4("ReportLocked").Value = 0
        rrcd4("EtsLocked").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        ' Second row: the bank account receives the net amount, with the full transferred amount
        ' as its euro deposit.
        rrcd4("importodepositi").Value = I_PD_Fondi.CNGCreceived.Text
        rrcd4("eurodepositi").Value = CNGCC_Transferred
        rrcd4("importoprelievi").Value = 0
        rrcd4("europrelievi").Value = 0
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4("numerotransazione").Value = ContaTrans
        rrcd4("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgRDiv
        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = PD_SedeComDiv
        End If
        rrcd4("IdSedeAmm").Value = PD_SedeAmmDiv
        On Error Resume Next
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * a_tassoeur
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * a_tassoeur
        rrcd4("IsoValuta").Value = C_valR
        rrcd4("TassoCambio").Value = 1 / a_tassoeur
        rrcd4("Dividi").Value = 1
        rrcd4.Update()
        ' The charge row is written only when the charges text is numeric and IsNt is False. On
        ' the local side, gross 1000 withdrawn then equals 950 plus 50 deposited.
        If IsNumeric(I_PD_Fondi.CNGCBankcharges.Text) = False Or IsNt(I_PD_Fondi.CNGCBankcharges.Text) = True Then
        Else
            rrcd4.AddNew()
            ' Unlike the other rows, the project comes from the expense account rather than the
            ' fixed 10000001, and IdProgettoAdmin is set only here.
            rrcd4("idprogetto").Value = Progetto_Collegato(PD_ContoSpeseC)
            rrcd4("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
            rrcd4("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
            rrcd4("Description").Value = I_PD_Fondi.CNGCDescrizione.Text
            rrcd4("Ref_Nr").Value = ""
            rrcd4("idconto").Value = PD_ContoSpeseC
            rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
            rrcd4("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
            rrcd4("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text
            rrcd4("idContatto").Value = 0
            rrcd4("IdValuta").Value = PD_ValCr
            rrcd4("IdProgettoAdmin").Value = PD_Contatto
            rrcd4("Definito").Value = True
            rrcd4("Spunta").Value = 0
            rrcd4("Correzione").Value = 0
            rrcd4("ReportLocked").Value = 0
            rrcd4("EtsLocked").Value = 0
            rrcd4("importodepositi").Value = 0
            rrcd4("importoprelievi").Value = 0
            rrcd4("eurodepositi").Value = 0
            rrcd4("europrelievi").Value = 0
            rrcd4("importodepositi").Value = I_PD_Fondi.CNGCBankcharges.Text
            ' The euro side of the charge is CNGCC_Bank. A negative value, for example when the
            ' transferred amount is less than the converted received amount, is moved to
            ' europrelievi below.
            rrcd4("eurodepositi").Value = CNGCC_Bank
            If rrcd4("importodepositi").Value < 0 Then
                rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                rrcd4("importodepositi").Value = 0
            End If
            If rrcd4("importoprelievi").Value < 0 Then
                rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                rrcd4("importoprelievi").Value = 0
            End If
            If rrcd4("eurodepositi").Value < 0 Then
                rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                rrcd4("eurodepositi").Value = 0
            End If
            If rrcd4("europrelievi").Value < 0 Then
                rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                rrcd4("europrelievi").Value = 0
            End If
            rrcd4("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4("numerotransazione").Value = ContaTrans
            rrcd4("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgRDiv
            If rrcd4("idprogettorendiconto").Value > 10000001 Then
                rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
            Else
                rrcd4("IdSedeCompetenza").Value = PD_SedeComDiv
            End If
            rrcd4("IdSedeAmm").Value = PD_SedeAmmDiv
            On Error Resume Next
            rrcd4("DValuta").Value = 0
            rrcd4("AValuta").Value = 0
            If rrcd4("IdValuta").Value = 1001 Then
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
            End If
            rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
            rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
            rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * a_tassoeur
            rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * a_tassoeur
            rrcd4("IsoValuta").Value = C_valR
            rrcd4("TassoCambio").Value = 1 / a_tassoeur
            rrcd4("Dividi").Value = 1
            rrcd4.Update()
        End If
        On Error Resume Next
        rrcd4.Close()
        ' Runs after the recordset is closed, so it sees the saved rows of this transaction.
        Call CreaViewes_14.P_AggiornaLoco(ContaTrans, Identificasede.Id_SedeGlobale)
Fine:
        ' A row still pending from AddNew would keep rrcd4 from closing.
        On Error Resume Next
        rrcd4.CancelUpdate()
        Close_rrcd()
        Exit Sub
Errore:
        ' Shows the error text, then resumes at Fine so a pending row is cancelled and the
        ' recordset is released.
        MsgBox(Err.Description)
        Resume Fine
    End Sub

End Module
