' Posts an exchange-rate difference as a balanced pair of rows in partitadoppia and saves transfer
' records in Transfershq, using form fields on I_PD_Fondi and module-level PD_ state.
' CNGCLggDiffCambio takes a new transaction number, writes one row on the transfers account and a
' matching row on the difference account, and then refreshes the summaries for that number.
' CNGCSalva_Carica and CNGCSalva_Scarica each add one Transfershq row and then fill in the ID of
' every row whose ID is null. CNGCSalva_Carica reads CNGCNumTr_DC, the box where CNGCLggDiffCambio
' writes its number. All three methods set PD_SedeAmm when it is empty and leave it set for later
' calls.
Partial Module I_PD_FondiContab
    Public Sub CNGCLggDiffCambio()

        Dim RsTrans As ADODB.Recordset
        Dim NumTrans As Double
        Dim KCambio As Decimal

        RsTrans = New ADODB.Recordset


        ' PD_SedeComDiv is replaced by the project's sede only when a project id is set and is
        ' above 10000001, the fixed project id written to the rows below.
        If Not IsNothing.IsNt(PD_ProgRDiv) And PD_ProgRDiv > 10000001 Then PD_SedeComDiv = Funzioni.Sede_progetto(PD_ProgRDiv)

        ' The handler is set only after the sede lookup, so it does not catch a failure in that
        ' lookup.
        On Error GoTo CNGCLggDiffCambio_Err
        ' The number is taken before the amount is checked, so the message and the text box show
        ' it even when the method exits at the checks below without writing any row.
        AggiornaProgressivoPrimaNota(NumTrans)

        MsgBox(ModuleTraduzioni.S_InfoRcdNrDC & NumTrans)

        I_PD_Fondi.CNGCNumTr_DC.Text = NumTrans

        If Not IsNumeric(I_PD_Fondi.CNGCDiffCambioCambiati.Text) Then Exit Sub

        If IsNothing.IsNt(I_PD_Fondi.CNGCDiffCambioCambiati.Text) Then Exit Sub

        ' The query is used only to open an updatable keyset on partitadoppia for AddNew, and no
        ' existing row is read.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("Description").Value = "Differenze cambio"
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = CNGCC_ContoTransfers
        ' IdGruppo always comes from the account through Conto_Collegato. The second row does the
        ' same for its own account.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.CNGCIddate.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The entered amount goes on the withdrawal side here and on the deposit side in the
        ' second row, so the two rows balance in euro.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.CNGCDiffCambioCambiati.Text


        ' Each pair of checks moves a negative amount to the opposite column as a positive value,
        ' so every column holds zero or more. For an entered -50, europrelievi -50 becomes
        ' eurodepositi 50 and europrelievi 0, and the second row ends with europrelievi 50.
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
        rrcd4.Fields("numerotransazione").Value = NumTrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        ' PD_SedeAmm is module-level state, so the default set here stays in force for the rest of
        ' the session.
        If IsNothing.IsNt(PD_SedeAmm) Then
            PD_SedeAmm = PD_SedeComDiv
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The rate is looked up by currency code, report date and reporting project. It scales the
        ' rendiconto columns, and TassoCambio stores its inverse, for example KCambio 0.5 gives
        ' TassoCambio 2. A zero rate makes the division fail and sends control to the handler.
        KCambio = F_TassoPd(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * KCambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * KCambio

        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / KCambio

        ' The first row is saved before AddNew starts the second on the same recordset. If the
        ' second row then fails, the first stays saved.
        Cn_rcd1Update(rrcd4)

        ' The second row reuses KCambio from the first because currency, date and project are the
        ' same.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.CNGCIddate.Text
        rrcd4.Fields("Description").Value = "Differenze cambio"
        rrcd4.Fields("Ref_Nr").Value = ""

        ' This is the exchange-difference account, the other side of the transfers account used in
        ' the first row.
        rrcd4.Fields("idconto").Value = PD_ContoDiffC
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
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.CNGCDiffCambioCambiati.Text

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
        rrcd4.Fields("numerotransazione").Value = NumTrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        If IsNothing.IsNt(PD_SedeAmm) Then
            PD_SedeAmm = PD_SedeComDiv
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * KCambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * KCambio

        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / KCambio
        ' Dividi is set only on this second row.
        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()
        ' From here on, errors from closing, updating the text box and refreshing the summaries
        ' are ignored.
        On Error Resume Next
        rrcd4.Close()
        I_PD_Fondi.CNGCNumTr_DC.Text = NumTrans
        '*
        '***** Sintetiche
        '*
        CreaViewes_14.P_AggiornaLoco(NumTrans, Id_SedeGlobale)


CNGCLggDiffCambio_Exit:
        Exit Sub

' The handler cancels any pending AddNew and closes rrcd4, so the next call can open it again.
' Rows already saved are not removed.
CNGCLggDiffCambio_Err:
        MsgBox(Err.Description)
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Resume CNGCLggDiffCambio_Exit

    End Sub
    ''' <summary>
    ''' Stores the transfer using the Div project and sede, the C bank and charges accounts, the
    ''' difference account and amount, and the difference transaction number taken from
    ''' CNGCNumTr_DC.
    ''' </summary>
    Public Sub CNGCSalva_Carica()
        '*
        '* parte relativa alla contabilizzazione per il bilancio
        '*
        TblInput = "Select * from Transfershq "
        ' The query has no filter, so the keyset covers the whole table even though only AddNew is
        ' used.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()

        rrcd1.Fields("IdSede1").Value = Identificasede.Id_SedeGlobale


        With rrcd1
            ' Under Resume Next, a field whose value fails to convert is left unset and the others
            ' are still written. For example, an empty CNGCExchangeRate_C makes CDbl fail, so only
            ' ExchangeRate is skipped.
            On Error Resume Next
            .Fields("Iddate").Value = I_PD_Fondi.CNGCIddate.Text
            ' Adding 0 turns the text into a number before it is stored, for example "100" becomes
            ' 100. Text that is not a number fails and the field is skipped.
            .Fields("grossTransferred").Value = I_PD_Fondi.CNGCNetTransferred.Text + 0
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.CNGCCambiatiInforEuro.Text + 0
            .Fields("grossbirr").Value = I_PD_Fondi.CNGCgrossbirr.Text
            .Fields("bankcharges").Value = I_PD_Fondi.CNGCBankcharges.Text
            .Fields("Received").Value = I_PD_Fondi.CNGCreceived.Text
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.CNGCExchangeRate_C.Text), 6)


            ' The transaction number is stored only when the box is not empty. Otherwise the
            ' column keeps the database's value for a new row.
            If Not IsNothing.IsNt(I_PD_Fondi.CNGCNumTr_C.Text) Then
                .Fields("numerotransazione").Value = I_PD_Fondi.CNGCNumTr_C.Text
            End If
            .Fields("idprogetto").Value = PD_ProgRDiv
            .Fields("IDContoBanca").Value = I_PD_Variabili.PD_ContoBancaC
            .Fields("IDContoSpese").Value = I_PD_Variabili.PD_ContoSpeseC
            .Fields("IDContoDC").Value = I_PD_Variabili.PD_ContoDiffC
            .Fields("DCambio").Value = I_PD_Fondi.CNGCDiffCambioCambiati.Text

            .Fields("NumeroTransazioneDC").Value = I_PD_Fondi.CNGCNumTr_DC.Text

            .Fields("Valuta").Value = PD_Val
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_ValCr
            .Fields("idsede").Value = PD_SedeComDiv


            .Fields("idgruppo1").Value = Conto_Collegato(PD_ContoSpeseC)
            .Fields("idgruppo2").Value = Conto_Collegato(PD_ContoBancaC)
            .Fields("idgruppo3").Value = Conto_Collegato(CNGCC_ContoTransfers)


            If IsNothing.IsNt(PD_SedeAmm) Then
                PD_SedeAmm = PD_SedeComDiv
            End If
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("idorigine").Value = PD_SedeAmm
            .Fields("IdDestinazione").Value = PD_SedeAmm
            .Fields("IdProgettoAdmin").Value = PD_Contatto
        End With

        ' Errors from Update and Close are raised to the caller here, not skipped.
        On Error GoTo 0
        rrcd1.Update()
        rrcd1.Close()
        ' Every row with a null ID gets idsede1 times 10000000 plus its autonumber, for example
        ' sede 3 and autonumber 42 give 30000042. Older rows still missing an ID are filled too.
        cn.Execute("Update Transfershq set ID = idsede1 * 10000000  + IdAutonumber  where id is null")
    End Sub
    ''' <summary>
    ''' Stores the transfer with the plain project, sede and accounts. Bank charges are zero, so
    ''' gross equals net and grossbirr equals Received.
    ''' </summary>
    Public Sub CNGCSalva_Scarica()
        '*
        '* parte relativa alla contabilizzazione per il bilancio
        '*
        TblInput = "Select * from Transfershq "
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()

        With rrcd1
            On Error Resume Next
            .Fields("Iddate").Value = I_PD_Fondi.CNGCIddate.Text
            ' Gross and net both come from CNGCNetTransferred, and charges are zero.
            .Fields("grossTransferred").Value = I_PD_Fondi.CNGCNetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.CNGCNetTransferred.Text
            .Fields("grossbirr").Value = I_PD_Fondi.CNGCAmountInCurrency.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = I_PD_Fondi.CNGCAmountInCurrency.Text
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.CNGCExchangeRate.Text), 6)


            If Not IsNothing.IsNt(I_PD_Fondi.CNGCNumTr_S.Text) Then
                .Fields("numerotransazione").Value = I_PD_Fondi.CNGCNumTr_S.Text
            End If
            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoBanca
            .Fields("IDContoSpese").Value = PD_ContoSpese
            .Fields("Valuta").Value = PD_Val
            ' The form's exchange rate is stored both rounded to six places and as the rate for
            ' the other currency.
            .Fields("ExchangeRateAltraValuta").Value = I_PD_Fondi.CNGCExchangeRate.Text
            .Fields("AmountInCurrency").Value = I_PD_Fondi.CNGCAmountInCurrency.Text
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val
            .Fields("idsede").Value = PD_SedeCom
            ' IdSede1 is set inside the Resume Next block here, whereas CNGCSalva_Carica sets it
            ' before the block.
            .Fields("IdSede1").Value = Id_SedeGlobale 'giugno2015


            If IsNothing.IsNt(PD_SedeAmm) Then
                PD_SedeAmm = PD_SedeCom
            End If
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("idgruppo1").Value = Conto_Collegato(PD_ContoSpese)
            .Fields("idgruppo2").Value = Conto_Collegato(PD_ContoBanca)
            .Fields("idgruppo3").Value = Conto_Collegato(CNGCC_ContoTransfers)
            .Fields("IdProgettoAdmin").Value = PD_Contatto
            .Fields("idorigine").Value = PD_SedeAmm
            .Fields("IdDestinazione").Value = PD_SedeAmm
        End With

        ' The Resume Next set inside the With block is still in force, so errors from saving,
        ' closing and the ID update are not reported to the caller.
        Cn_rcd1Update(rrcd1)
        rrcd1.Close()
        ' The prefix comes from the current Id_SedeGlobale, not from each row's idsede1, so any
        ' other row with a null ID also gets this sede's prefix.
        cn.Execute("Update Transfershq set ID = " & Id_SedeGlobale * 10000000 & " + IdAutonumber  where id is null")
    End Sub

End Module
