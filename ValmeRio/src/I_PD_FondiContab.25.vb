' Saves transfer data entered on form I_PD_Fondi through two routines. TLHQ_SalvaTrHq writes one
' Transfershq row, either new or existing. TCOMLggScarica posts a balancing pair of partitadoppia
' rows that share one transaction number. Both routines read module-level PD_ values (project,
' accounts, currency, seats) and use the shared connection cn. They also use the shared
' recordsets: rrcd1 is closed through Close_rrcd, and rrcd4 is closed directly. The first routine
' wraps its writes in paired TLHQInvertiSegno calls; the second writes both rows inside one
' database transaction and rolls it back on any error.
Partial Module I_PD_FondiContab
    Sub TLHQ_SalvaTrHq()

        ' Any error from here jumps to ERR_SALVA, which shows the message, drops the pending edit
        ' and makes the second TLHQInvertiSegno call if needed.
        On Error GoTo ERR_SALVA
        Dim rsTr As ADODB.Recordset
        Dim Invertito As Boolean = False
        rsTr = New ADODB.Recordset

        'modulouniversale che si attiva solo con il modulo contabilita
        If IsNothing.IsNt(Id_Transferhq) = True Then
            TblInput = "Select * from Transfershq "

            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1("IdSede1").Value = Id_SedeGlobale
        Else
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()


        End If
        With rrcd1
            ' TLHQInvertiSegno runs once before the form values are read and once after the save.
            ' Invertito is set right after the first call, so the handler makes the matching call
            ' only when the first one happened.
            TLHQInvertiSegno()
            Invertito = True
            .Fields("Iddate").Value = I_PD_Fondi.TLHQIddate.Text
            ' GrossTransferred and NetTransferred both take the net text box and Transfercharges
            ' is zeroed, so every save stores gross equal to net.
            .Fields("GrossTransferred").Value = I_PD_Fondi.TLHQNetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.TLHQNetTransferred.Text
            .Fields("Grossbirr").Value = I_PD_Fondi.TLHQGrossbirr.Text
            ' An empty box leaves Bankcharges as stored. Otherwise the value is written, then
            ' negated when TLHQCheck3 is unchecked, e.g. 15 is stored as -15.
            If I_PD_Fondi.TLHQBankcharges.Text <> "" Then .Fields("Bankcharges").Value = I_PD_Fondi.TLHQBankcharges.Text
            If I_PD_Fondi.TLHQCheck3.CheckState = CheckState.Unchecked And I_PD_Fondi.TLHQBankcharges.Text <> "" Then .Fields("Bankcharges").Value = .Fields("Bankcharges").Value * -1
            .Fields("Received").Value = I_PD_Fondi.TLHQReceived.Text
            ' CDbl raises on non-numeric text, which sends control to the handler; rounding keeps
            ' six decimals, e.g. 0.12345678 becomes 0.123457.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.TLHQExchangeRate.Text), 6)
            ' The number is overwritten only when one is typed, so editing with an empty box keeps
            ' the stored number.
            If IsNothing.IsNt(I_PD_Fondi.TLHQNrTr.Text) = False Then .Fields("numerotransazione").Value = I_PD_Fondi.TLHQNrTr.Text
            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoBanca
            .Fields("IDContoSpese").Value = PD_ContoSpese
            .Fields("Valuta").Value = PD_Val
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val
            .Fields("idsede").Value = PD_SedeCom
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idorigine").Value = 0
            .Fields("IdDestinazione").Value = 0
        End With
        ' IdAutonumber is read only after this first Update has stored the row. Example: IdSede1 3
        ' and IdAutonumber 42 give id 30000042. For an existing row IdSede1 is not set here, so
        ' its stored value is used.
        rrcd1.Update()
        rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        ' This is the matching second call. Invertito is cleared so that an error in Close_rrcd
        ' does not make the handler call it a third time.
        TLHQInvertiSegno()
        Invertito = False
        Close_rrcd()
        Exit Sub

ERR_SALVA:
        MsgBox(Err.Description)
        Resume ANNULLA_SALVA
ANNULLA_SALVA:
        ' Errors are ignored during cleanup so that the close is always reached.
        On Error Resume Next
        ' CancelUpdate drops only edits that Update has not yet stored.
        rrcd1.CancelUpdate()
        If Invertito Then TLHQInvertiSegno()
        Close_rrcd()


    End Sub
    Sub TCOMLggScarica()
        On Error GoTo ERR_TESTOBUTTON
        Dim NumeroTR As Double
        Dim Kstringa As String
        Dim KForza As Decimal
        Dim InTransazione As Boolean = False
        ' TCOM_VBank is zeroed on every call, even when the routine exits early below.
        TCOM_VBank = 0
        ' The competence seat is refreshed from the project only for projects above 10000001;
        ' otherwise PD_SedeCom keeps whatever value it already had.
        If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If

        On Error GoTo ERR_TESTOBUTTON
        ' Non-numeric rate text ends the routine silently, before a number is drawn or anything is
        ' written.
        If Not IsNumeric(I_PD_Fondi.TCOMExchangeRate.Text) Then Exit Sub
        If Not IsNumeric(I_PD_Fondi.TCOMExcRate_C.Text) Then Exit Sub
        ' The number is taken before either row is written and announced once both are stored;
        ' both rows share it.
        Call AggiornaProgressivoPrimaNota(NumeroTR)
        I_PD_Fondi.TCOMNumTr_S.Text = NumeroTR
        ' The recordset is opened only to add rows to partitadoppia.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' From here on, any error rolls back both rows through the handler.
        cn.BeginTrans()
        InTransazione = True
        Call rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'la numerazione non è gestita dai programmi ma manualment
        rrcd4.AddNew()     'aggiungo record array
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoCompensazioni
        ' IdGruppo is derived from the account set just above, so these two assignments must stay
        ' in this order.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0   'idcontatto 0 non ha collegamenti
        rrcd4.Fields("importodepositi").Value = 0 'importo
        rrcd4.Fields("importoprelievi").Value = 0 'importo
        rrcd4.Fields("eurodepositi").Value = 0 'importo
        rrcd4.Fields("europrelievi").Value = 0 'importo
        ' Only currencies above 1001 take TCOMImporto_cambiato as the local amount. For currency
        ' 1001 the local amounts are copied from the euro columns further down; below 1001 they
        ' stay 0.
        If PD_Val > 1001 Then

            rrcd4.Fields("importodepositi").Value = TCOMImporto_cambiato
            rrcd4.Fields("importoprelievi").Value = 0
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = TCOMParziale_EuroCambiato 'importo
        rrcd4.Fields("europrelievi").Value = 0 'importo
        ' Negative amounts move to the opposite column as positives. Example: deposits -50 become
        ' withdrawals 50 and deposits 0. The next check then sees 50, which is not negative, and
        ' leaves it; the euro pair follows the same rule.
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("IdValuta").Value = PD_Val 'idvaluta
        rrcd4.Fields("Definito").Value = True ' record definito
        rrcd4.Fields("Spunta").Value = 0   'contabilita
        rrcd4.Fields("Correzione").Value = 0   'corretta
        rrcd4.Fields("ReportLocked").Value = 0   'bloccata
        rrcd4.Fields("EtsLocked").Value = 0           'bloccata


        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTR
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        ' For a project above 10000001 the competence seat comes from the project; otherwise the
        ' refreshed PD_SedeCom is used.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

        End If
        ' Filling PD_SedeAmm here changes shared state. The second row and later calls see the
        ' copied seat.
        If IsNothing.IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error GoTo ERR_TESTOBUTTON       ' conteggio in euro

        rrcd4.Fields("DValuta").Value = 0  'valutaestera
        rrcd4.Fields("AValuta").Value = 0  'valutaestera


        ' For currency 1001 the local amounts mirror the euro amounts, which have already been
        ' moved to the positive side.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value  'importo
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value 'importo
        End If

        ' Both columns are multiplied by 0, so DValuta and AValuta always end as 0.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0  'valutaestera
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0  'valutaestera


        ' Kstringa and KForza are computed once and reused for the second row. Both rows share
        ' currency, DataReport and project.
        Kstringa = StringaValuta(rrcd4.Fields("IdValuta").Value) 'stringa tasso

        KForza = F_TassoPd(Kstringa, rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Example: importodepositi 1000 with KForza 0.025 gives Darerendiconto 25 and
        ' AvereRendiconto 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * KForza  'forzatura da importo a Drareredivisa
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * KForza  'forzatura da importo a Drareredivisa
        rrcd4.Fields("IsoValuta").Value = C_valR
        ' Example: KForza 0.025 gives TassoCambio 40. A KForza of 0 makes this Decimal division
        ' raise, and the handler below discards both rows.
        rrcd4.Fields("TassoCambio").Value = 1 / KForza  ' valuta rispetto alla lira se tasso =0
        rrcd4.Fields("Dividi").Value = 1      'riferimemto tasso
        ' fine scrittura valuta estera

        rrcd4.Update()     'registro il record



        'AGGIUNGO UN ALTRA TRANSAZIONE
        'la numerazione non è gestita dai programmi ma manualment
        rrcd4.AddNew()     'aggiungo record array
        ' The second row posts the same amounts to the bank account PD_ContoBanca on the opposite
        ' side, so the pair balances.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0   'idcontatto 0 non ha collegamenti

        rrcd4.Fields("IdValuta").Value = PD_Val 'idvaluta
        rrcd4.Fields("Definito").Value = True ' record definito
        rrcd4.Fields("Spunta").Value = 0   'contabilita
        rrcd4.Fields("Correzione").Value = 0   'corretta
        rrcd4.Fields("ReportLocked").Value = 0   'bloccata
        rrcd4.Fields("EtsLocked").Value = 0           'bloccata
        rrcd4.Fields("importodepositi").Value = 0 'importo
        rrcd4.Fields("importoprelievi").Value = 0 'importo
        rrcd4.Fields("eurodepositi").Value = 0 'importo
        rrcd4.Fields("europrelievi").Value = 0 'importo
        ' For currencies above 1001 the local amount goes to withdrawals, mirroring the first row.
        ' Deposits are zeroed again just below whatever branch runs.
        If PD_Val > 1001 Then

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = TCOMImporto_cambiato
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0 'importo
        ' The euro amount goes to withdrawals here. Example: TCOMParziale_EuroCambiato -80 gives
        ' the first row europrelievi 80 and this row eurodepositi 80 once the checks below run.
        rrcd4.Fields("europrelievi").Value = TCOMParziale_EuroCambiato 'importo
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0


        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTR
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

        End If
        If IsNothing.IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        On Error GoTo ERR_TESTOBUTTON       ' conteggio in euro
        rrcd4.Fields("DValuta").Value = 0  'valutaestera
        rrcd4.Fields("AValuta").Value = 0  'valutaestera

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value  'importo
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value 'importo
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0  'valutaestera
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0  'valutaestera


        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * KForza  'forzatura da importo a Drareredivisa
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * KForza  'forzatura da importo a Drareredivisa
        rrcd4.Fields("IsoValuta").Value = C_valR
        ' KForza is unchanged from the first row, whose identical division has already succeeded,
        ' so this one cannot newly fail.
        rrcd4.Fields("TassoCambio").Value = 1 / KForza  ' valuta rispetto alla lira se tasso =0
        rrcd4.Fields("Dividi").Value = 1      'riferimemto tasso
        ' fine scrittura valuta estera
        rrcd4.Update()     'registro il record

        ' The commit comes only after both rows are stored, so either both rows exist or neither
        ' does.
        rrcd4.Close()
        cn.CommitTrans()
        ' The flag is cleared so that an error in the message or P_AggiornaLoco does not try to
        ' roll back rows already committed.
        InTransazione = False

        I_PD_Fondi.TCOMNumTr_S.Text = NumeroTR
        MsgBox(S_InfoRcdNr() & NumeroTR)
        ' P_AggiornaLoco gets the committed number and the current seat only after the commit has
        ' succeeded.
        CreaViewes_14.P_AggiornaLoco(NumeroTR, Id_SedeGlobale)
L0:
        Exit Sub

' This handler covers the whole routine; once the journal rows are being written it also
' discards them.
ERR_TESTOBUTTON:
        MsgBox(Err.Description)
        If InTransazione Then Resume L1
        ' Errors raised before BeginTrans just end the routine; there is nothing to undo.
        Resume L0
L1:
        ' Errors are suppressed here so that RollbackTrans is still reached if CancelUpdate or
        ' Close raise.
        On Error Resume Next
        rrcd4.CancelUpdate()
        rrcd4.Close()
        cn.RollbackTrans()

    End Sub
End Module
