' Posts a funds transfer as one double-entry transaction, reading the amounts from the I_PD_Fondi
' form. It first works out the received and bank-charge amounts in both the entered currency and
' euro, then takes a new transaction number. It then appends two or three rows to partitadoppia
' under that one number: a withdrawal from the credit account, a deposit to the bank account, and,
' when charges were entered, a charges row on the expense account. All rows share module-level
' state for currency, cost centres and reporting project, and one rate looked up for the first
' row. Any error shows a message and jumps to the cleanup, which still calls P_AggiornaLoco.
Partial Module I_PD_FondiContab
    Public Sub TONG_LggPrToOngCarica()
        On Error GoTo Err_Registra
        Dim C_NumeroTR As Double

        Dim InfoIRR As Decimal
        '**modifica
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            PD_SedeComDiv = Sede_progetto(PD_ProgR)
        End If

        ' Net received in the entered currency is gross minus charges, with empty charges counting
        ' as 0. A non-numeric gross or rate raises an error in CDbl and sends control to
        ' Err_Registra before any row is written.
        I_PD_Fondi.TONGReceived.Text = CDbl(I_PD_Fondi.TONGGrossBirr.Text) + 0 - (If(IsNt(I_PD_Fondi.TONGBankcharges.Text), 0, CDbl(I_PD_Fondi.TONGBankcharges.Text)) + 0)
        ' Euro figures: received is the net amount divided by the rate, and the bank difference is
        ' what was transferred minus what was received. Example: gross 1000, charges 20, rate 50
        ' gives 980 received, 19.60 euro received, and with 20.00 transferred a bank difference of
        ' 0.40.
        TONGC_Received = CDbl(I_PD_Fondi.TONGReceived.Text) / CDbl(I_PD_Fondi.TONGExcRate_C.Text)
        TONGC_Received = Math.Round(TONGC_Received, 2)
        TONGC_Transferred = CDec(Math.Round(CDbl(I_PD_Fondi.TONGCInforEuro.Text), 2))
        TONGC_bank = TONGC_Transferred - TONGC_Received

        If IsNt(I_PD_Fondi.TONGBankcharges.Text) Then
            TONGC_Received = TONGC_Transferred
            TONGC_bank = 0
        End If

        If IsNt(I_PD_Fondi.TONGBankcharges.Text) Then
            TONGC_Received = TONGC_Transferred
            TONGC_bank = 0
        End If

        ' For currency 1001 the charge is kept in the entered units (1000 - 980 = 20), because the
        ' rows below then store the entered amounts in the euro columns.
        If PD_ValCr = 1001 Then
            TONGC_bank = CDbl(I_PD_Fondi.TONGGrossBirr.Text) + 0 - (CDbl(I_PD_Fondi.TONGReceived.Text) + 0)
        End If

        ' C_NumeroTR starts at 0 and is shown, displayed on the form and stamped on every row, so
        ' it must hold the new number once this call returns.
        AggiornaProgressivoPrimaNota(C_NumeroTR)
        MsgBox(S_InfoRcdNr & C_NumeroTR)
        I_PD_Fondi.TONGNumTr_C.Text = C_NumeroTR
        ' The recordset is opened keyset and pessimistic only so that rows can be appended with
        ' AddNew and Update.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = (I_PD_Fondi.TONGIddate.Text)
        rrcd4.Fields("dataFattura").Value = (I_PD_Fondi.TONGIddate.Text)
        rrcd4.Fields("Description").Value = (I_PD_Fondi.TONGDescription.Text)
        '*** modifica
        rrcd4.Fields("Ref_Nr").Value = ("")
        ' First row: the credit account gives up the gross amount, stored as a withdrawal.
        rrcd4.Fields("idconto").Value = F_ProgettiCreditiOng()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TONGGrossBirr.Text
            rrcd4.Fields("europrelievi").Value = TONGC_Transferred
        Else
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TONGGrossBirr.Text

        End If
        ' A negative amount is moved to the opposite side as a positive value, so each column pair
        ' ends with at most one non-zero, non-negative value. The same four checks repeat in every
        ' row.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0

        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        '****fine nuova modifica
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0


        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Spunta").Value = 0

        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = C_NumeroTR
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        ' The administrative cost centre falls back to the competence one when PD_SedeAmm is
        ' empty. Rows 2 and 3 reuse PD_SedeAmmDiv as it stands after this.
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmmDiv = PD_SedeComDiv
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv

        ' While the optional value fields are set, errors are ignored and execution carries on;
        ' the Err_Registra handler is restored right after them in each row.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the entered-currency columns copy the euro columns, so all rows carry
        ' the same figures in both pairs. Example: 1000 withdrawn gives 1000 in both
        ' importoprelievi and europrelievi.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by zero leaves DValuta and AValuta at 0. If a value is not numeric, the
        ' error is ignored and the 0 set just above remains.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo Err_Registra

        ' The rate is looked up once from this row's currency, report date and reporting project.
        ' Rows 2 and 3 reuse it, since they carry the same three values.
        InfoIRR = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), (rrcd4.Fields("DataReport").Value), (rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * InfoIRR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * InfoIRR
        rrcd4.Fields("IsoValuta").Value = C_valR
        ' A zero rate makes this division fail, and the handler then cancels the row not yet
        ' saved.
        rrcd4.Fields("TassoCambio").Value = 1 / InfoIRR

        rrcd4.Fields("Dividi").Value = 1
        ' Update saves the row; AddNew then starts the next row on the same recordset.
        rrcd4.Update()
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = (I_PD_Fondi.TONGIddate.Text)
        rrcd4.Fields("dataFattura").Value = (I_PD_Fondi.TONGIddate.Text)
        rrcd4.Fields("Description").Value = (I_PD_Fondi.TONGDescription.Text)
        '*** modifica
        rrcd4.Fields("Ref_Nr").Value = ("")
        ' Second row: the bank account receives the net amount, stored as a deposit, in both
        ' currencies.
        rrcd4.Fields("idconto").Value = PD_ContoBancaC
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Spunta").Value = 0

        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TONGReceived.Text
            rrcd4.Fields("eurodepositi").Value = TONGC_Received
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.TONGReceived.Text

        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0

        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        '****fine nuova modifica
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0


        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0

        End If
        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = C_NumeroTR
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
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
        On Error GoTo Err_Registra

        ' InfoIRR is the value already computed for the first row.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * InfoIRR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * InfoIRR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / InfoIRR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        ' The charges row is written only when the charges field holds a number. Otherwise the
        ' transaction has just the two rows, which balance when TONGC_bank is 0, as it is set when
        ' charges are empty.
        If Not IsNumeric(I_PD_Fondi.TONGBankcharges.Text) Or IsNt(I_PD_Fondi.TONGBankcharges.Text) Then
            GoTo L0
        End If
        rrcd4.AddNew()
        ' Third row: the charges go to the expense account, under the project linked to that
        ' account rather than 10000001.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpeseC)
        rrcd4.Fields("dataTransazione").Value = (I_PD_Fondi.TONGIddate.Text)
        rrcd4.Fields("dataFattura").Value = (I_PD_Fondi.TONGIddate.Text)
        ' The text copied from the description is capped at 50 characters, after the "Oneri "
        ' prefix.
        rrcd4.Fields("Description").Value = ("Oneri " & Left(I_PD_Fondi.TONGDescription.Text, 50))
        '*** modifica
        rrcd4.Fields("Ref_Nr").Value = ("")
        rrcd4.Fields("idconto").Value = PD_ContoSpeseC
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TONGBankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro side always takes TONGC_bank, which completes the balance. From the example:
        ' 20.00 withdrawn equals 19.60 plus 0.40 deposited.
        rrcd4.Fields("eurodepositi").Value = TONGC_bank
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0

        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        '****fine nuova modifica
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0


        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0

        End If
        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = C_NumeroTR
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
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
        On Error GoTo Err_Registra

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * InfoIRR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * InfoIRR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / InfoIRR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
' Both the normal path and the error path arrive here. A row started with AddNew but not yet saved
' is cancelled, while rows already saved by Update remain in the table.
L0:
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If

        ' This runs after an error too. If the error came before the number was assigned,
        ' C_NumeroTR is still 0.
        P_AggiornaLoco(C_NumeroTR, Id_SedeGlobale)
        Exit Sub
Err_Registra:
        MsgBox(Err.Description)
        ' Resume clears the error state and continues at the cleanup label.
        Resume L0
    End Sub
End Module
