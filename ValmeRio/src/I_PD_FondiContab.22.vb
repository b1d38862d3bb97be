' Turns the amounts typed on the I_PD_Fondi form into one balanced posting in partitadoppia. It
' first works out an exchange rate, the received amount in net terms and the bank charge, and
' keeps them in I_PD_Variabili. Then, inside one transaction on the shared connection cn, it uses
' the shared recordset rrcd4 to append four rows, or five when a bank charge is entered, all
' stamped with the same transaction number. After the commit it hands the number to a refresh
' routine and writes one linking row to partitadoppiaCollegate through rrcd3. A failure while the
' rows are written rolls the whole posting back.
Partial Module I_PD_FondiContab
    Public Sub THqHqLgg_THqToHq()
        ' Starts at 0 and is passed to AggiornaProgressivoPrimaNota; the value it holds afterwards
        ' is shown in the THqHqNrTr box and written to numerotransazione on every row.
        Dim P_codiceInserito As Double

        ' The rate box is only checked for being numeric; its value is never read, because it is
        ' overwritten below with the rate worked out from gross and net.
        If IsNumeric(I_PD_Fondi.THqHqExchangeRate.Text) = False Then Exit Sub

        P_codiceInserito = 0
        ' The site of competence is looked up only for a filled-in project above 10000001;
        ' otherwise PD_SedeCom keeps whatever value it already held, and that value goes to
        ' IdSedeCompetenza on every row.
        If IsNt(I_PD_Variabili.PD_ProgR) = False And I_PD_Variabili.PD_ProgR > 10000001 Then
            I_PD_Variabili.PD_SedeCom = Sede_progetto(I_PD_Variabili.PD_ProgR)
        End If

        ' An empty, zero or non-numeric net amount, or a non-numeric gross amount, stops here,
        ' before either is used in the division.
        If IsNt(I_PD_Fondi.THqHqNetTransferred.Text) = True OrElse IsNumeric(I_PD_Fondi.THqHqNetTransferred.Text) = False OrElse IsNumeric(I_PD_Fondi.THqHqGrossbirr.Text) = False OrElse CDbl(I_PD_Fondi.THqHqNetTransferred.Text) = 0 Then Exit Sub
        ' The rate is gross divided by net, kept to six decimals: a gross of 55000 against a net
        ' of 1000 gives 55.
        I_PD_Fondi.THqHqExchangeRate.Text = Math.Round(I_PD_Fondi.THqHqGrossbirr.Text / I_PD_Fondi.THqHqNetTransferred.Text, 6)

        ' Received in net terms is the received amount divided by that rate: continuing the
        ' example, 54450 / 55 gives 990, then rounded to two decimals.
        I_PD_Variabili.THqHqC_Received = I_PD_Fondi.THqHqreceived.Text / I_PD_Fondi.THqHqExchangeRate.Text
        I_PD_Variabili.THqHqC_Received = Math.Round(I_PD_Variabili.THqHqC_Received, 2)
        ' FormatNumber returns text with two decimals, and the later subtractions and field
        ' assignments take that text as a number.
        I_PD_Variabili.THqHqC_Transferred = FormatNumber(I_PD_Fondi.THqHqNetTransferred.Text, 2)
        I_PD_Variabili.THqHqC_Received = FormatNumber(I_PD_Variabili.THqHqC_Received, 2)

        ' The bank charge is what was sent minus what arrived: 1000.00 - 990.00 = 10.00 in the
        ' example.
        I_PD_Variabili.THqHqC_bank = FormatNumber(I_PD_Variabili.THqHqC_Transferred - I_PD_Variabili.THqHqC_Received, 2)
        ' With no charge typed, the computed difference is dropped and the whole transferred
        ' amount counts as received, so no charge row is written and rows one and two still
        ' balance.
        If IsNt(I_PD_Fondi.THqHqBankcharges.Text) = True Then
            I_PD_Variabili.THqHqC_Received = I_PD_Variabili.THqHqC_Transferred
            I_PD_Variabili.THqHqC_bank = 0
        End If
        ' PD_ValoreBanca is set to the charge but is not read again in this method.
        I_PD_Variabili.PD_ValoreBanca = I_PD_Variabili.THqHqC_bank


        'Iniziamo la scrittura nel database
        AggiornaProgressivoPrimaNota(P_codiceInserito)

        ' The number is shown before the transaction begins, so after a rollback the box still
        ' holds it.
        I_PD_Fondi.THqHqNrTr.Text = P_codiceInserito

        ' The recordset is opened only to append rows; cursor type 1 and lock type 2 are ADO's
        ' keyset cursor and pessimistic locking, giving an updatable recordset for AddNew and
        ' Update.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' Every row added below belongs to this one transaction, which is committed only after the
        ' last Update.
        cn.BeginTrans()
        On Error GoTo ErrScrittura
        rrcd4.Open(TblOutput, cn, 1, 2)


        ' Row one: the bank account PD_ContoBancaC pays out. The local withdrawal is the gross
        ' amount, or the net amount when the currency id is 1001; the euro withdrawal is the net
        ' amount.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!DataFattura = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = I_PD_Variabili.PD_ContoBancaC
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!importodepositi = 0
        If I_PD_Variabili.PD_ValCr <> 1001 Then
            rrcd4!importoprelievi = I_PD_Fondi.THqHqGrossbirr.Text
        Else
            rrcd4!importoprelievi = I_PD_Fondi.THqHqNetTransferred.Text
        End If
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.THqHqNetTransferred.Text
        ' These four checks keep each amount non-negative by moving a negative value, sign
        ' reversed, into the other column of its pair: a withdrawal of -500 becomes a deposit of
        ' 500. Rows two, four and five repeat the block.
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        rrcd4!IdValuta = I_PD_Variabili.PD_ValCr
        rrcd4!Definito = True
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!numerotransazione = P_codiceInserito
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm
        ' From here on, a failing statement stops the posting and the rows written so far are
        ' undone.
        On Error GoTo ErrScrittura
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' For currency id 1001 the local columns are set equal to the euro columns, after the sign
        ' swap has already run on both.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        ' Multiplying by zero leaves DValuta and AValuta at 0 whatever the amounts.
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        Dim VV_Cambio As Decimal
        ' The rate is fetched once, from this first row's currency, report date and project, and
        ' reused for every later row; all rows take those three values from the same sources.
        VV_Cambio = F_TassoPd(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        ' Deposits become Darerendiconto and withdrawals AvereRendiconto, each multiplied by the
        ' rate: a deposit of 990 at a rate of 0.5 gives 495.
        rrcd4!Darerendiconto = rrcd4!importodepositi * VV_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * VV_Cambio
        rrcd4!IsoValuta = C_valR
        ' A rate of zero makes this division fail, which jumps to ErrScrittura and undoes the
        ' posting.
        rrcd4!TassoCambio = 1 / VV_Cambio
        rrcd4!Dividi = 1

        rrcd4.Update()

        ' Row two: the account from F_ContoTransfersDaLoco receives the money. In euro it takes
        ' transferred minus charge, 1000 - 10 = 990 in the example, which with row three's 10
        ' offsets row one's withdrawal of 1000.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!DataFattura = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = F_ContoTransfersDaLoco()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = I_PD_Variabili.PD_ValCr
        rrcd4!Definito = True
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        ' For any other currency id the local deposit is the received amount as typed, not a value
        ' derived from the rate.
        If I_PD_Variabili.PD_ValCr <> 1001 Then
            rrcd4!importodepositi = I_PD_Fondi.THqHqreceived.Text
        Else
            rrcd4!importodepositi = I_PD_Variabili.THqHqC_Transferred - I_PD_Variabili.THqHqC_bank
        End If
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = I_PD_Variabili.THqHqC_Transferred - I_PD_Variabili.THqHqC_bank
        rrcd4!europrelievi = 0
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!numerotransazione = P_codiceInserito
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm

        On Error GoTo ErrScrittura
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        rrcd4!Darerendiconto = rrcd4!importodepositi * VV_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * VV_Cambio
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / VV_Cambio
        rrcd4!Dividi = 1
        rrcd4.Update()

        ' Row three is written only when a charge was typed; it goes to the charges account
        ' PD_ContoSpeseC, under the project linked to that account, with a fixed description.
        If IsNt(I_PD_Fondi.THqHqBankcharges.Text) = False Then
            rrcd4.AddNew()
            rrcd4!idprogetto = Progetto_Collegato(I_PD_Variabili.PD_ContoSpeseC)
            rrcd4!dataTransazione = I_PD_Fondi.THqHqIdDataBil.Text
            rrcd4!DataReport = I_PD_Fondi.THqHqIdDate.Text
            rrcd4!DataFattura = I_PD_Fondi.THqHqIdDate.Text
            rrcd4!Description = "Bank service charge for Transfers "
            rrcd4!Ref_Nr = ""
            rrcd4!idconto = I_PD_Variabili.PD_ContoSpeseC
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!IdValuta = I_PD_Variabili.PD_ValCr

            rrcd4!IdProgettoAdmin = I_PD_Variabili.PD_Contatto

            rrcd4!Definito = True
            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!ReportLocked = 0
            rrcd4!EtsLocked = 0
            ' The local deposit is the typed charge unless the currency id is 1001, while the euro
            ' deposit is the computed difference; this row has no sign swap, so a negative
            ' difference is stored as a negative deposit.
            If I_PD_Variabili.PD_ValCr <> 1001 Then
                rrcd4!importodepositi = I_PD_Fondi.THqHqBankcharges.Text
            Else
                rrcd4!importodepositi = I_PD_Variabili.THqHqC_bank
            End If
            rrcd4!importoprelievi = 0
            rrcd4!eurodepositi = I_PD_Variabili.THqHqC_bank
            rrcd4!europrelievi = 0
            rrcd4!idsede = Id_SedeGlobale
            rrcd4!numerotransazione = P_codiceInserito
            rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
            rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
            rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm
            On Error GoTo ErrScrittura
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!IdValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!importoprelievi * 0
            rrcd4!Darerendiconto = rrcd4!importodepositi * VV_Cambio
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * VV_Cambio
            rrcd4!IsoValuta = C_valR
            rrcd4!TassoCambio = 1 / VV_Cambio
            rrcd4!Dividi = 1
            rrcd4.Update()
        End If

        ' Rows four and five form a second pair: the account from F_ContoInvii pays out the same
        ' amounts as row one.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!DataFattura = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = F_ContoInvii()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!importodepositi = 0
        If I_PD_Variabili.PD_ValCr <> 1001 Then
            rrcd4!importoprelievi = I_PD_Fondi.THqHqGrossbirr.Text
        Else
            rrcd4!importoprelievi = I_PD_Fondi.THqHqNetTransferred.Text
        End If
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.THqHqNetTransferred.Text
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        rrcd4!IdValuta = I_PD_Variabili.PD_ValCr
        rrcd4!Definito = True
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!numerotransazione = P_codiceInserito
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm
        On Error GoTo ErrScrittura
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        rrcd4!Darerendiconto = rrcd4!importodepositi * VV_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * VV_Cambio
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / VV_Cambio
        rrcd4!Dividi = 1
        rrcd4.Update()

        rrcd4.AddNew()

        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.THqHqIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!DataFattura = I_PD_Fondi.THqHqIdDate.Text
        rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        If I_PD_Fondi.THqHqCheck3.CheckState = 1 Then
            rrcd4!Description = I_PD_Fondi.THqHqDescription.Text
        End If
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = F_ContoTransfers()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = I_PD_Variabili.PD_ValCr
        rrcd4!Definito = True
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        ' Row five books row four's amounts as a deposit on the account from F_ContoTransfers, so
        ' in euro the pair cancels, 1000 out and 1000 in, whether or not a charge was entered.
        If I_PD_Variabili.PD_ValCr <> 1001 Then
            rrcd4!importodepositi = I_PD_Fondi.THqHqGrossbirr.Text
        Else
            rrcd4!importodepositi = I_PD_Fondi.THqHqNetTransferred.Text
        End If
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = I_PD_Fondi.THqHqNetTransferred.Text
        rrcd4!europrelievi = 0
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If


        rrcd4!idsede = Id_SedeGlobale
        rrcd4!numerotransazione = P_codiceInserito
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm
        On Error GoTo ErrScrittura
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        rrcd4!Darerendiconto = rrcd4!importodepositi * VV_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * VV_Cambio
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / VV_Cambio
        rrcd4!Dividi = 1
        rrcd4.Update()



        ' The recordset is closed before the commit; once committed, the rows stay even if a later
        ' step fails.
        rrcd4.Close()
        cn.CommitTrans()
        ' From here an error is skipped instead of reaching ErrScrittura, so a failure in the
        ' refresh, the message or the linking row leaves the posted rows in place.
        On Error Resume Next

        I_PD_Fondi.THqHqNrTr.Text = P_codiceInserito


        ' Runs only after the commit, with the new number and the global site.
        CreaViewes_14.P_AggiornaLoco(P_codiceInserito, Id_SedeGlobale)

        MsgBox(S_InfoRcdNr & P_codiceInserito)

L0:
        Close_rrcd()
        With rrcd3
            ' The linking row records the form name TransferhqToHq and the site; its three
            ' secondary transaction numbers stay 0.
            sql = "select * from partitadoppiaCollegate  where  numerotransazione = 0"
            .Open(sql, cn, 1, 2)

            .AddNew()
            !Form = "TransferhqToHq"
            !idsede = Id_SedeGlobale
            !numerotransazione = 0
            !NumeroTransazione1 = 0
            !NumeroTransazione2 = 0
            !NumeroTransazione3 = 0
            ' The primary number is read back from the THqHqNrTr box, not from P_codiceInserito,
            ' so an empty box leaves it at 0.
            If IsNt(I_PD_Fondi.THqHqNrTr.Text) = False Then
                !numerotransazione = I_PD_Fondi.THqHqNrTr.Text
            End If

            .Update()
            .Close()
        End With
        Exit Sub
        Resume L0

ErrScrittura:
        ' A failing statement while the rows are written lands here: the pending row is
        ' discarded and the rows already written are undone.
        If rrcd4.State = 1 Then
            ' A non-zero EditMode means an AddNew is still pending, so it is cancelled before the
            ' recordset is closed.
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' The error text is shown after the rollback, and the method ends without running the
        ' refresh or writing the linking row.
        cn.RollbackTrans()
        MsgBox(Err.Description)

    End Sub

End Module
