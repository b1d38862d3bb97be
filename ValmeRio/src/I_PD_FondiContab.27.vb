' Turns the amounts on the I_PD_Fondi form into a double-entry transaction in the partitadoppia
' table. TCOMLggCarica first works out the received amount and its value at the form's rate, then
' gets a transaction number from AggiornaProgressivoPrimaNota. It then adds a row on
' PD_ContoCompensazioni for the outgoing amount and a row on PD_ContoBancaC for the amount
' received; when bank charges are entered, it also adds a row on PD_ContoSpeseC for the
' difference. All rows share that number, the form's date and description, and the PD_ globals for
' currency, report project and offices, which the method may update before use. Every row's report
' amounts use one rate from F_TassoPd, fetched while the first row is built.
Partial Module I_PD_FondiContab
    Public Sub TCOMLggCarica()
        Dim NumRecordCreati As Double
        ' Only a report project above 10000001 gets its competence office looked up; copying ps
        ' back into PD_ProgRDiv keeps any change Sede_progetto makes to its argument.
        If IsNt(PD_ProgRDiv) = False And PD_ProgRDiv > 10000001 Then
            Dim ps As Object = PD_ProgRDiv
            PD_SedeComDiv = Sede_progetto(ps)
            PD_ProgRDiv = ps
        End If
        ' Exits before any number is taken or any row is written, so a non-numeric rate leaves the
        ' database untouched.
        If IsNumeric(I_PD_Fondi.TCOMExcRate_C.Text) = False Then Exit Sub
        If PD_ValCr = 1001 Then I_PD_Fondi.TCOMExcRate_C.Text = 1
        ' Adding 0 makes VB convert the text to a number, so this is a subtraction and not a
        ' string join: gross 1000 minus charges 15 gives 985.
        I_PD_Fondi.TCOMReceived.Text = I_PD_Fondi.TCOMGrossbirr.Text + 0 - (I_PD_Fondi.TCOMBankcharges.Text + 0)
        ' With the 985 above and a rate of 50, TCOMC_Received is 19.7, rounded to two places on
        ' the next line.
        TCOMC_Received = I_PD_Fondi.TCOMReceived.Text / I_PD_Fondi.TCOMExcRate_C.Text
        TCOMC_Received = Math.Round(TCOMC_Received, 2)
        TCOMC_Transferred = Math.Round(CDbl(I_PD_Fondi.TCOMChanged.Text), 2)
        ' TCOM_VBank is what the charges row will carry in eurodepositi: transferred 20.00 minus
        ' received 19.70 gives 0.30.
        TCOM_VBank = TCOMC_Transferred - TCOMC_Received
        ' With no bank charges, received is set equal to transferred, so no difference is left to
        ' post.
        If IsNt(I_PD_Fondi.TCOMBankcharges.Text) = True Then
            TCOMC_Received = TCOMC_Transferred
            TCOM_VBank = 0
        End If
        If IsNt(I_PD_Fondi.TCOMBankcharges.Text) = True Then
            TCOMC_Received = TCOMC_Transferred
            TCOM_VBank = 0
        End If
        ' For currency 1001 the rate is forced to 1, so the difference is taken in the form's own
        ' amounts; gross minus received equals the charges.
        If PD_ValCr = 1001 Then
            TCOM_VBank = I_PD_Fondi.TCOMGrossbirr.Text + 0 - (I_PD_Fondi.TCOMReceived.Text + 0)
        End If
        ' NumRecordCreati is not assigned anywhere else here, so the number shown, put on the form
        ' and stamped on every row comes from this call.
        AggiornaProgressivoPrimaNota(NumRecordCreati)
        MsgBox(S_InfoRcdNr() & NumRecordCreati)
        I_PD_Fondi.TCOMNumTr_C.Text = NumRecordCreati
        ' The filter on idtransazione = 0 gives a recordset used only to append the new rows.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Until On Error Resume Next further down replaces this handler, an error jumps to Errore,
        ' which cancels the pending row.
        On Error GoTo Errore
        ' First row, on the clearing account under project 10000001: the gross amount and the
        ' transferred amount both go out as prelievi.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoCompensazioni
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TCOMGrossbirr.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = TCOMC_Transferred
        Else
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TCOMGrossbirr.Text
        End If
        ' Sign normalisation: a negative amount moves, made positive, to the opposite column. For
        ' example, importoprelievi of -50 becomes importodepositi of 50. Depositi is checked
        ' before prelievi, so a value just moved across is already positive and is not moved back.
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
        rrcd4.Fields("numerotransazione").Value = NumRecordCreati
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        ' Setting the global here means the later rows also get the competence office when no
        ' administrative office is set.
        If IsNt(PD_SedeAmmDiv) = True Then PD_SedeAmmDiv = PD_SedeComDiv
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv
        ' From here on, errors are skipped rather than sent to Errore.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the importo columns are copied from the euro columns, so both pairs
        ' hold the same amounts.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        Dim Cambio As Decimal
        Dim xISO As String
        ' Cambio is fetched once and reused unchanged for the bank and charges rows.
        xISO = StringaValuta(rrcd4.Fields("IdValuta").Value)
        Cambio = F_TassoPd(xISO, rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Report amounts are the importo columns multiplied by Cambio. TassoCambio stores the
        ' inverse, so a Cambio of 0.02 gives 50. A Cambio of zero raises an error that is skipped,
        ' leaving TassoCambio unset.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        ' The first row must be written before AddNew starts the next one on the same recordset.
        rrcd4.Update()
        ' Second row, on the bank account: the amount received is a deposit, in importo for
        ' currencies other than 1001 and in the euro column in every case.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoBancaC
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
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
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TCOMReceived.Text
            rrcd4.Fields("eurodepositi").Value = TCOMC_Received
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.TCOMReceived.Text
        End If
        ' Prelievi are reset so the bank row carries only a deposit before the sign checks.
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
        rrcd4.Fields("numerotransazione").Value = NumRecordCreati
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        ' The charges row is skipped when the charges field is not numeric or is empty; only the
        ' first two rows are then written.
        If IsNumeric(I_PD_Fondi.TCOMBankcharges.Text) = False Or IsNt(I_PD_Fondi.TCOMBankcharges.Text) = True Then GoTo NO_Charges

        rrcd4.AddNew()
        ' Unlike the other rows, which use 10000001, the project here comes from the charges
        ' account.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpeseC)
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoSpeseC
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TCOMBankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro columns balance across the three rows: transferred 20.00 out equals received
        ' 19.70 plus the 0.30 difference in. A negative difference, where more is received than
        ' transferred, is moved to europrelievi by the checks below.
        rrcd4.Fields("eurodepositi").Value = TCOM_VBank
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
        rrcd4.Fields("numerotransazione").Value = NumRecordCreati
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001, importodepositi was left at 0 above and is filled here from the euro
        ' difference.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
NO_Charges:
        On Error Resume Next
        ' P_AggiornaLoco runs only after all rows are written and the recordset is closed, using
        ' the same transaction number and global office.
        rrcd4.Close()
        P_AggiornaLoco(NumRecordCreati, Id_SedeGlobale)

Fine:
        ' Both the normal path and the error path end here, so Close_rrcd always runs.
        Close_rrcd()
        Exit Sub

Errore:
        ' Only a row still being added is cancelled; rows already written by Update stay in the
        ' table.
        MsgBox(Err.Description)
        If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()

        Resume Fine

    End Sub
End Module
