' Posts one headquarters transfer from the values on the I_PD_Fondi form as a set of double-entry
' rows in partitadoppia, all under one transaction number. It first derives the exchange rate from
' the gross and net amounts, then the received amount and the bank charge in the net currency, and
' keeps these in I_PD_Variabili. It writes paired rows: a bank withdrawal against transit and
' charge deposits, then a withdrawal from the F_ContoInvii account against a deposit to the
' F_ContoTransfers account. Every row is converted to the report currency with one rate, jm. After
' that it records the transaction number in a partitadoppiaCollegate link row under the form name
' "TransferhqToHq".
Partial Module I_PD_FondiContab
    Public Sub TLHQ_LggToHq()
        'Trasferimento TLHQ


        Dim C_ProgressivoTR As Double
        Dim jm As Decimal

        ' The rate field only has to hold a number to get past this check, because the rate is
        ' recomputed from the gross and net amounts a few lines below.
        If IsNumeric(I_PD_Fondi.TLHQExchangeRate.Text) = False Then
            Exit Sub
        End If
        ' When a reporting project above 10000001 is set, its competence office is looked up, and
        ' PD_ProgR is then written back from y after the call.
        If IsNothing.IsNt(I_PD_Variabili.PD_ProgR) = False And I_PD_Variabili.PD_ProgR > 10000001 Then
            Dim y As Double = I_PD_Variabili.PD_ProgR
            I_PD_Variabili.PD_SedeCom = Sede_progetto(y)
            I_PD_Variabili.PD_ProgR = y
        End If

        ' Stops when IsNt holds for the net amount, before that amount is used as a divisor.
        If IsNothing.IsNt(I_PD_Fondi.TLHQNetTransferred.Text) Then
            Exit Sub
        End If

        ' The rate is gross over net, rounded to 6 places. For example, 55000 gross over 1000 net
        ' gives 55.
        I_PD_Fondi.TLHQExchangeRate.Text = Math.Round(CDbl(I_PD_Fondi.TLHQGrossbirr.Text) / CDbl(I_PD_Fondi.TLHQNetTransferred.Text), 6)

        ' The received amount is turned into the net currency with that rate. For example, 54450 /
        ' 55 gives 990.00, so with 1000.00 transferred the bank charge below is 10.00.
        I_PD_Variabili.TLHQC_Received = CDbl(I_PD_Fondi.TLHQReceived.Text) / CDbl(I_PD_Fondi.TLHQExchangeRate.Text)
        I_PD_Variabili.TLHQC_Received = Math.Round(I_PD_Variabili.TLHQC_Received, 2)
        I_PD_Variabili.TLHQC_Transferred = FormatNumber(I_PD_Fondi.TLHQNetTransferred.Text, 2)
        I_PD_Variabili.TLHQC_Received = FormatNumber(I_PD_Variabili.TLHQC_Received, 2)

        I_PD_Variabili.TLHQC_bank = FormatNumber(I_PD_Variabili.TLHQC_Transferred - I_PD_Variabili.TLHQC_Received, 2)


        ' With no bank charge entered, the whole transfer counts as received and the charge is
        ' zero. The transit row then balances the bank row by itself, and the charge row is
        ' skipped.
        If IsNothing.IsNt(I_PD_Fondi.TLHQBankcharges.Text) Then
            I_PD_Variabili.TLHQC_Received = I_PD_Variabili.TLHQC_Transferred
            I_PD_Variabili.TLHQC_bank = 0
        End If

        ' C_ProgressivoTR from this call becomes numerotransazione on every row written below,
        ' which ties the rows into one transaction.
        ErrorHandling.AggiornaProgressivoPrimaNota(C_ProgressivoTR)
        I_PD_Fondi.TLHQNrTr.Text = CDbl(C_ProgressivoTR)


        ' This recordset is opened only to add rows, and each AddNew/Update pair below writes one
        ' of them.
        TblOutput = "select * from partitadoppia where idtransazione =0"


        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TLHQIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.TLHQIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TLHQIddate.Text
        rrcd4!idContatto = 0
        rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        If I_PD_Fondi.TLHQCheck3.CheckState = CheckState.Checked Then rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        rrcd4!Ref_Nr = ""
        ' This first row withdraws the transfer from the bank account PD_ContoBanca. The import
        ' column takes the gross amount unless PD_Val is 1001, and the euro column always takes
        ' the net amount.
        rrcd4!idconto = I_PD_Variabili.PD_ContoBanca
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        rrcd4!importodepositi = 0

        If I_PD_Variabili.PD_Val <> 1001 Then
            rrcd4!importoprelievi = I_PD_Fondi.TLHQGrossbirr.Text
        Else
            rrcd4!importoprelievi = I_PD_Fondi.TLHQNetTransferred.Text
        End If


        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.TLHQNetTransferred.Text


        ' These four checks keep each pair of columns non-negative. A negative amount moves to the
        ' opposite column as a positive one, so a withdrawal of -50 becomes a deposit of 50.
        ' Deposits are checked before withdrawals.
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
        rrcd4!IdValuta = I_PD_Variabili.PD_Val

        rrcd4!Definito = True

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0

        rrcd4!idsede = Id_SedeGlobale
        rrcd4!numerotransazione = C_ProgressivoTR
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm

        ' From here to the end of the procedure, a statement that raises an error is skipped and
        ' execution goes on with the next one.
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' With currency 1001 the import columns are replaced by the euro columns, so both pairs
        ' carry the same figures.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        ' jm is fetched once, from this row's currency, report date and reporting project, and is
        ' reused by every later row. The report amounts are the import amounts times jm, and
        ' TassoCambio stores the inverse. For example, a jm of 0.02 gives 50.
        jm = F_TassoPd(StringaValuta(rrcd4!IdValuta), CDate(rrcd4!DataReport), CDbl(rrcd4!idprogettorendiconto))
        rrcd4!Darerendiconto = rrcd4!importodepositi * jm
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * jm
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / jm
        rrcd4!Dividi = 1
        rrcd4.Update()


        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TLHQIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.TLHQIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TLHQIddate.Text
        rrcd4!idContatto = 0
        rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        If I_PD_Fondi.TLHQCheck3.CheckState = CheckState.Checked Then rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        rrcd4!Ref_Nr = ""
        ' The transit row takes the received amount as a deposit. Together with the charge row it
        ' matches the bank withdrawal. Example: 990 + 10 = 1000. With no charge it takes the gross.
        rrcd4!idconto = F_ContoInviiTraloco()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = I_PD_Variabili.PD_Val
        rrcd4!Definito = True

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0


        ' The deposit here is the Received field, or the gross amount when no charge is entered.
        ' With currency 1001 it is transferred minus charge, which makes 990 in the example.
        If I_PD_Variabili.PD_Val <> 1001 Then
            rrcd4!importodepositi = I_PD_Fondi.TLHQReceived.Text
            If IsNothing.IsNt(I_PD_Fondi.TLHQBankcharges.Text) Then rrcd4!importodepositi = I_PD_Fondi.TLHQGrossbirr.Text
        Else
            rrcd4!importodepositi = I_PD_Variabili.TLHQC_Transferred - I_PD_Variabili.TLHQC_bank
        End If

        rrcd4!importoprelievi = 0
        ' In the euro column, transferred minus charge matches the 1000 euro withdrawal once the
        ' charge row adds its 10.
        rrcd4!eurodepositi = I_PD_Variabili.TLHQC_Transferred - I_PD_Variabili.TLHQC_bank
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
        rrcd4!numerotransazione = C_ProgressivoTR
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm

        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4!Darerendiconto = rrcd4!importodepositi * jm
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * jm
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / jm
        rrcd4!Dividi = 1
        rrcd4.Update()

        If IsNothing.IsNt(I_PD_Fondi.TLHQBankcharges.Text) = False Then

            rrcd4.AddNew()
            ' The charge row books to the expense account PD_ContoSpese, under the project that
            ' Progetto_Collegato returns for that account, with a fixed description. It is the
            ' only row that sets IdProgettoAdmin.
            rrcd4!idprogetto = Progetto_Collegato(I_PD_Variabili.PD_ContoSpese)
            rrcd4!dataTransazione = I_PD_Fondi.TLHQIdDataBil.Text
            rrcd4!DataReport = I_PD_Fondi.TLHQIddate.Text
            rrcd4!DataFattura = I_PD_Fondi.TLHQIddate.Text
            rrcd4!idContatto = 0
            rrcd4!Description = "Bank service charge for Transfers "
            rrcd4!Ref_Nr = ""
            rrcd4!idconto = I_PD_Variabili.PD_ContoSpese
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!IdValuta = I_PD_Variabili.PD_Val
            rrcd4!IdProgettoAdmin = 0
            rrcd4!Definito = True

            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!ReportLocked = 0
            rrcd4!EtsLocked = 0

            If I_PD_Variabili.PD_Val <> 1001 Then
                ' The charge entered on the form is used as the import amount. With currency 1001
                ' the computed TLHQC_bank is used, which is 10.00 in the example.
                rrcd4!importodepositi = I_PD_Fondi.TLHQBankcharges.Text
            Else
                rrcd4!importodepositi = I_PD_Variabili.TLHQC_bank
            End If

            rrcd4!importoprelievi = 0
            ' The euro deposit is always the computed charge, so it is 0 if the charge field was
            ' blank when the amounts were derived.
            rrcd4!eurodepositi = I_PD_Variabili.TLHQC_bank
            rrcd4!europrelievi = 0

            rrcd4!idsede = Id_SedeGlobale
            rrcd4!numerotransazione = C_ProgressivoTR
            rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
            rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
            rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm

            On Error Resume Next
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!IdValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!importoprelievi * 0

            rrcd4!Darerendiconto = rrcd4!importodepositi * jm
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * jm
            rrcd4!IsoValuta = C_valR
            rrcd4!TassoCambio = 1 / jm
            rrcd4!Dividi = 1
            rrcd4.Update()

        End If

        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TLHQIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.TLHQIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TLHQIddate.Text
        rrcd4!idContatto = 0
        rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        If I_PD_Fondi.TLHQCheck3.CheckState = CheckState.Checked Then rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        rrcd4!Ref_Nr = ""
        ' The second pair starts here with a withdrawal from the F_ContoInvii account. It uses the
        ' same gross or net amounts as the bank row, so it mirrors that row on another account.
        rrcd4!idconto = F_ContoInvii()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!importodepositi = 0

        If I_PD_Variabili.PD_Val <> 1001 Then
            rrcd4!importoprelievi = I_PD_Fondi.TLHQGrossbirr.Text
        Else
            rrcd4!importoprelievi = I_PD_Fondi.TLHQNetTransferred.Text
        End If


        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.TLHQNetTransferred.Text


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
        rrcd4!IdValuta = I_PD_Variabili.PD_Val

        rrcd4!Definito = True

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0

        rrcd4!idsede = Id_SedeGlobale
        rrcd4!numerotransazione = C_ProgressivoTR
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm

        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4!Darerendiconto = rrcd4!importodepositi * jm
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * jm
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / jm
        rrcd4!Dividi = 1
        rrcd4.Update()

        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TLHQIdDataBil.Text
        rrcd4!DataReport = I_PD_Fondi.TLHQIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TLHQIddate.Text
        rrcd4!idContatto = 0
        rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        If I_PD_Fondi.TLHQCheck3.CheckState = CheckState.Checked Then rrcd4!Description = I_PD_Fondi.TLHQDescription.Text
        rrcd4!Ref_Nr = ""
        ' The F_ContoTransfers row deposits exactly what the F_ContoInvii row withdrew. The two
        ' rows therefore balance each other in both column pairs.
        rrcd4!idconto = F_ContoTransfers()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = I_PD_Variabili.PD_Val
        rrcd4!Definito = True

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0

        If I_PD_Variabili.PD_Val <> 1001 Then
            rrcd4!importodepositi = I_PD_Fondi.TLHQGrossbirr.Text
        Else
            rrcd4!importodepositi = I_PD_Fondi.TLHQNetTransferred.Text
        End If

        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = I_PD_Fondi.TLHQNetTransferred.Text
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
        rrcd4!numerotransazione = C_ProgressivoTR
        rrcd4!idprogettorendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!IdSedeCompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!IdSedeAmm = I_PD_Variabili.PD_SedeAmm


        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4!Darerendiconto = rrcd4!importodepositi * jm
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * jm
        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / jm
        rrcd4!Dividi = 1
        rrcd4.Update()

        ' The number is shown on the form again after all rows are written. P_AggiornaLoco gets
        ' the same transaction and office ids.
        rrcd4.Close()

        I_PD_Fondi.TLHQNrTr.Text = CDbl(C_ProgressivoTR)
        P_AggiornaLoco(C_ProgressivoTR, Id_SedeGlobale)
        MsgBox(S_InfoRcdNr() & CDbl(C_ProgressivoTR))
L0:
        ' The link row goes through rrcd3 after Close_rrcd has run, and it is opened with the same
        ' numerotransazione = 0 filter, which is used only for adding.
        Close_rrcd()
        Dim rs As ADODB.Recordset
        rs = rrcd3

        sql = "select * from partitadoppiaCollegate where numerotransazione = 0"

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rs.AddNew()
        ' The link row names this transfer type. Its three secondary transaction numbers stay at
        ' zero.
        rs!Form = "TransferhqToHq"
        rs!idsede = Id_SedeGlobale
        rs!numerotransazione = 0
        rs!NumeroTransazione1 = 0
        rs!NumeroTransazione2 = 0
        rs!NumeroTransazione3 = 0
        ' The main number is read back from the form field set above and stays 0 if that field is
        ' blank.
        If IsNothing.IsNt(I_PD_Fondi.TLHQNrTr.Text) = False Then rs!numerotransazione = I_PD_Fondi.TLHQNrTr.Text
        rs.Update()
        rs.Close()
        rs = Nothing

        Exit Sub
        Resume L0
    End Sub
End Module
