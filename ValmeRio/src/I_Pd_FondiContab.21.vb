' Converts the amounts typed on the I_PD_Fondi transfer page into rounded decimal values, then
' appends ledger rows through the shared rrcd4 recordset and one link row through rrcd3. The
' conversion has to run first, because the module-level values THqHqC_Transferred, THqHqC_Received
' and THqHqC_bank feed both the rows and PD_ValoreBanca. One rate from F_TassoPd is looked up on
' the first row and reused by every later row to fill the report-currency columns. Each row copies
' its dates, description, office and project ids from shared globals. Negative amounts are moved
' to the opposite column, and each row is saved with Update before the next AddNew.
Partial Module I_PD_FondiContab

    ''' <summary>
    ''' Posts one transfer between head offices as ledger lines in partitadoppia that all share one
    ''' transaction number. The lines are a withdrawal from the bank account, a deposit to the
    ''' transfers-from-loco account, an optional bank charge, and a mirrored send/transfer pair. A
    ''' link row in partitadoppiaCollegate comes last. It returns silently, posting nothing, when
    ''' the rate, gross or received text is not numeric or the net transferred box is empty.
    ''' </summary>
    Public Sub THqHqLgg_THqToHqInvertito()
        'Conversione Valuta
        If (IsNumeric(I_PD_Fondi.THqHqExchangeRate.Text) = False) Then Exit Sub
        ' mPDPS is only filled when a project is selected; it then overrides the shared
        ' PD_SedeCom, which every row writes to IdSedeCompetenza.
        Dim mPDPS As Double
        ' nrTr starts at zero and is handed to AggiornaProgressivoPrimaNota; whatever it holds
        ' afterwards is written into numerotransazione on every ledger row and shown to the user.
        Dim nrTr As Double
        ' TassoR is set once, on the first ledger row, and every later row multiplies by the same
        ' value, so all lines of the transaction share one report rate.
        Dim TassoR As Decimal

        ' PD_SedeCom is reassigned only when PD_ProgR is present and greater than 10000001;
        ' otherwise it keeps whatever value it already had.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then mPDPS = Sede_progetto(PD_ProgR) : PD_SedeCom = mPDPS
        If IsNt(I_PD_Fondi.THqHqNetTransferred.Text) Then Exit Sub
        ' Gross and received are checked here because both are divided below; a non-numeric value
        ' in either would make CDbl fail.
        If IsNumeric(I_PD_Fondi.THqHqGrossbirr.Text) = False Or IsNumeric(I_PD_Fondi.THqHqreceived.Text) = False Then Exit Sub

        ' The rate box is overwritten with gross divided by net, so the check at the top only
        ' needs the old text to be numeric. Example: gross 10000 and net 200 give a rate of 50. A
        ' net of zero is not guarded here.
        I_PD_Fondi.THqHqExchangeRate.Text = Math.Round(CDbl(I_PD_Fondi.THqHqGrossbirr.Text) / CDbl(I_PD_Fondi.THqHqNetTransferred.Text), 6)

        ' The received amount is brought back to the transferred currency with the new rate.
        ' Example: 9800 received at rate 50 gives 196.00.
        THqHqC_Received = CDec(CDbl(I_PD_Fondi.THqHqreceived.Text) / CDbl(I_PD_Fondi.THqHqExchangeRate.Text))
        THqHqC_Received = Math.Round(THqHqC_Received, 2)

        ' FormatNumber to two decimals followed by CDec rounds both values to cents before they
        ' are subtracted, so the bank figure has no stray fractions.
        THqHqC_Transferred = CDec(FormatNumber(I_PD_Fondi.THqHqNetTransferred.Text, 2))
        THqHqC_Received = CDec(FormatNumber(THqHqC_Received, 2))

        ' The bank charge is the part of the transfer that did not arrive. Example: 200.00
        ' transferred and 196.00 received leave 4.00.
        THqHqC_bank = CDec(FormatNumber(THqHqC_Transferred - THqHqC_Received, 2))
        ' When the bank charges box is empty, the difference is dropped: received is set equal to
        ' transferred and the charge to zero, so no charge row is written below.
        If IsNt(I_PD_Fondi.THqHqBankcharges.Text) = True Then
            THqHqC_Received = THqHqC_Transferred
            THqHqC_bank = 0
        End If

        ' PD_ValoreBanca is shared state that holds the same charge figure used for the ledger
        ' rows.
        PD_ValoreBanca = THqHqC_bank

        AggiornaProgressivoPrimaNota(nrTr)
        I_PD_Fondi.THqHqNrTr.Text = nrTr
        ' The condition idtransazione = 0 is used to open the recordset for appending with AddNew.
        ' The keyset cursor and pessimistic lock allow the rows to be added and updated.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' First row: a withdrawal from the bank account held in PD_ContoBancaC.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoBancaC
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("importodepositi").Value = 0
        ' The local withdrawal is the gross amount unless PD_ValCr is 1001, in which case it is
        ' the net amount. The second-currency withdrawal is always the net amount.
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.THqHqGrossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.THqHqNetTransferred.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.THqHqNetTransferred.Text
        ' These four checks move a negative amount into the opposite column as a positive one.
        ' Example: importoprelievi of -50 becomes importodepositi 50 and importoprelievi 0.
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = nrTr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        ' From here on, a failing field assignment is skipped and execution continues with the
        ' next statement.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency id 1001 the local columns are overwritten with the second-currency columns,
        ' so both pairs hold the same amounts.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The rate depends on this row's currency, report date and project. It is stored in TassoR
        ' and reused unchanged for every row that follows.
        TassoR = F_TassoPd(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Report-currency amounts are the local amounts times TassoR, and TassoCambio stores the
        ' inverse. Example: TassoR 0.02 gives TassoCambio 50.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = CDec(1) / TassoR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Second row: a deposit to the account returned by F_ContoTransfersDaLoco, for the amount
        ' that arrived after the charge.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfersDaLoco()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.THqHqreceived.Text
        Else
            ' For currency 1001 the deposit is transferred minus charge. Example: 200.00 - 4.00 =
            ' 196.00, which together with the 4.00 charge row balances the 200.00 bank withdrawal.
            rrcd4.Fields("importodepositi").Value = THqHqC_Transferred - THqHqC_bank
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = THqHqC_Transferred - THqHqC_bank
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = nrTr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = CDec(1) / TassoR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Third row, written only when a bank charge was entered. It is posted to PD_ContoSpeseC
        ' under that account's linked project, with PD_Contatto in IdProgettoAdmin and a fixed
        ' description.
        If IsNt(I_PD_Fondi.THqHqBankcharges.Text) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpeseC)
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.THqHqIdDataBil.Text
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.THqHqIdDate.Text
            rrcd4.Fields("DataFattura").Value = I_PD_Fondi.THqHqIdDate.Text
            rrcd4.Fields("Description").Value = "Bank service charge for Transfers "
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = PD_ContoSpeseC
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdValuta").Value = PD_ValCr
            rrcd4.Fields("IdProgettoAdmin").Value = PD_Contatto
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            ' Outside currency 1001 the local amount is the charges text as typed, while the
            ' second-currency column always takes the computed THqHqC_bank.
            If PD_ValCr <> 1001 Then
                rrcd4.Fields("importodepositi").Value = I_PD_Fondi.THqHqBankcharges.Text
            Else
                rrcd4.Fields("importodepositi").Value = THqHqC_bank
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = THqHqC_bank
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
            If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
            If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = nrTr
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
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
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
            rrcd4.Fields("IsoValuta").Value = C_valR
            rrcd4.Fields("TassoCambio").Value = CDec(1) / TassoR
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
        End If

        ' Fourth row: a withdrawal from the account returned by F_ContoInvii. It uses the same
        ' gross or net amounts as the bank row.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("importodepositi").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.THqHqGrossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.THqHqNetTransferred.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.THqHqNetTransferred.Text
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = nrTr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = CDec(1) / TassoR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Fifth row: a deposit to the account returned by F_ContoTransfers, for the same amounts.
        ' In every column it mirrors the withdrawal on the fourth row, so the pair nets to zero.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.THqHqIdDate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4.Fields("Description").Value = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.THqHqGrossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.THqHqNetTransferred.Text
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.THqHqNetTransferred.Text
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = nrTr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = CDec(1) / TassoR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        ' The recordset is closed only after every AddNew and Update, so all ledger rows go
        ' through the same open rrcd4.
        rrcd4.Close()

        I_PD_Fondi.THqHqNrTr.Text = nrTr
        ' P_AggiornaLoco is given the new transaction number and the office id once all ledger
        ' rows are saved. The message box then shows that number to the user.
        CreaViewes_14.P_AggiornaLoco(nrTr, Id_SedeGlobale)
        MsgBox(S_InfoRcdNr() & nrTr)
L0:
        Close_rrcd()
        With rrcd3
            ' The link row is appended through rrcd3, opened on an empty selection in the same way
            ' as the ledger recordset.
            sql = "select * from partitadoppiaCollegate where numerotransazione = 0"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .AddNew()
            .Fields("Form").Value = "TransferhqToHq"
            .Fields("idsede").Value = Id_SedeGlobale
            ' All four transaction number fields start at zero. Only numerotransazione is then
            ' replaced with the number from the form, and only when that box is not empty.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If IsNt(I_PD_Fondi.THqHqNrTr.Text) = False Then
                .Fields("numerotransazione").Value = I_PD_Fondi.THqHqNrTr.Text
            End If
            .Update()
            .Close()
        End With
        Exit Sub
        Resume L0

    End Sub

End Module
