' Records one funds transfer as double-entry rows in the partitadoppia table. Dates, description
' and amounts come from the I_PD_Fondi form, and accounts, currency, project and site ids come
' from I_PD_Variabili. One recordset, rrcd4, takes each row through AddNew, field assignments and
' Update, and every row shares the transaction number fetched at the start. The rows are built to
' balance: the F_ContoInvii account plus the charge account receive what the bank account gives
' up, and when the currency is not 1001 a further pair on the F_ContoTransfers and F_ContoInvii
' accounts offset each other. The report rate and ISO code are looked up once, while the first row
' is built, and reused for every later row, so that block has to stay first.
Partial Module I_PD_FondiContab

    ''' <summary>
    ''' A run that reaches the end adds the first and second rows, a third when TRTransfersChargeVal
    ''' holds a value, and two more when PD_Val is not 1001.
    ''' </summary>
    Public Sub I_PDTRAggiorna_Lgg()
        ' An error raised outside the On Error Resume Next stretches, including in any Update,
        ' jumps to Gest_Err, which shows it, closes the recordset, clears the error and exits. Rows
        ' already saved with Update stay saved, and TRNumReg and P_AggiornaLoco at the end are
        ' skipped.
        On Error GoTo Gest_Err

        Dim NrOperazione As Double
        Dim SedeGlobale As Double

        '''' verifichiamo la possibilità di utilizzare una valuta su progetto
        Close_rrcd()
        SedeGlobale = Identificasede.Id_SedeGlobale
        ' NrOperazione is passed to AggiornaProgressivoPrimaNota before any row exists. Every row
        ' below stores it in numerotransazione, and it is shown in TRNumReg straight away and
        ' again at the end.
        ErrorHandling.AggiornaProgressivoPrimaNota(NrOperazione)
        I_PD_Fondi.TRNumReg.Text = NrOperazione

        '''' -------- carichiamo la voce cassa
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' A keyset cursor with pessimistic locking lets AddNew and Update write through this
        ' recordset. It stays open for all rows and is closed only after the last Update or in
        ' Gest_Err.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' First row: the F_ContoInvii account on the deposit side. The project id 10000001 is
        ' fixed in every row except the charge row, which takes its project from
        ' Progetto_Collegato.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TRIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TRIddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TRIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TRDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_ContoInvii()

        '''' andiamo a ottenere il codice conto coerente
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        '''' corrispettivo progetto correntel'occasione.
        rrcd4.Fields("idContatto").Value = 0
        ' All four amount fields start at 0, so the sign checks and rate multiplications below
        ' always find a number, even on the side that gets no amount.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The deposit is the currency amount less the transfer charge when one is given: amount
        ' 1000 and charge 15 give 985, and with no charge it stays 1000. The subtraction itself
        ' turns the Text values into numbers.
        rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TRAmountInCurr.Text
        If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TRAmountInCurr.Text - I_PD_Fondi.TRTransfersChargeVal.Text + 0.0
        End If

        rrcd4.Fields("importoprelievi").Value = 0

        ' The euro side takes the net transferred figure rounded to 2 decimals, so 984.996 is
        ' stored as 985.00.
        rrcd4.Fields("eurodepositi").Value = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)

        rrcd4.Fields("europrelievi").Value = 0


        ' IdValuta is set before the 1001 test and the rate lookup, both of which read it back
        ' from the row.
        rrcd4.Fields("IdValuta").Value = I_PD_Variabili.PD_Val

        ' Sign normalisation, repeated in every block: a negative withdrawal moves to the deposit
        ' side as a positive value and vice versa, leaving the other side at 0. A deposit of -985
        ' ends as importoprelievi 985 and importodepositi 0. Withdrawals are checked first, so a
        ' value flipped there is already positive when the deposit test runs.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrOperazione
        rrcd4.Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR

        rrcd4.Fields("IdSedeCompetenza").Value = I_PD_Variabili.PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm



        '''' andiamo a bacare il codice ets e l'eventuale flag per la gestione conti badge
        'verificaimo se forzare il contatto sulla riga
        On Error Resume Next
        ' On Error Resume Next, set just above, stays active until the On Error GoTo Gest_Err set
        ' before each Update. Until then any failing statement is skipped. F_UsaBadge runs
        ' after F_UsaContatto, so when both hold, the badge wins and IdContatto goes back to 0.
        If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = I_PD_Variabili.PD_Contatto
        ''''verifichiamo se usare il contatto come badge

        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge


        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the currency amounts are replaced by the euro amounts, so both pairs
        ' of fields hold the same figures; any other currency keeps its own values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by 0 leaves DValuta and AValuta at 0 for any numeric amount, the same value
        ' written just above.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        Dim ISoValutaloco As String
        Dim TassoLocoStringa As Decimal

        ' The report rate is fetched once, from this row's currency, report date and reporting
        ' project. Later rows use the same PD_Val, TRIddate and PD_ProgR, so they reuse
        ' TassoLocoStringa and ISoValutaloco. Moving or dropping this block would leave those
        ' variables at their default values for the later rows.
        TassoLocoStringa = F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ISoValutaloco = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        ' When IsNt returns True for the looked-up rate, the rate falls back to 1, so report
        ' amounts equal the currency amounts.
        If IsNt(TassoLocoStringa) = True Then TassoLocoStringa = 1

        ' Report amounts are the currency amounts times the rate: a deposit of 985 at rate 0.8
        ' gives Darerendiconto 788. TassoCambio below stores the inverse, 1 / 0.8 = 1.25.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoLocoStringa
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoLocoStringa
        rrcd4.Fields("IsoValuta").Value = ISoValutaloco

        rrcd4.Fields("TassoCambio").Value = 1 / TassoLocoStringa
        rrcd4.Fields("Dividi").Value = 1

        ' Gest_Err is restored before Update so a failed save is reported and the pending row
        ' cancelled, instead of being skipped by Resume Next.
        On Error GoTo Gest_Err
        rrcd4.Update()


        ''''carichiamo callmessagevoce detrazione bancaria


        '''' -------- carichiamo la voce cassa

        rrcd4.AddNew()
        ' Second row: the bank account PD_ContoBanca on the withdrawal side, with the full
        ' currency amount and the gross euro amount. When the charge row is written, the first and
        ' third rows split these: 985 + 15 = 1000 in currency, and net plus (gross - net) = gross
        ' in euros.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TRIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TRIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TRDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = I_PD_Variabili.PD_ContoBanca

        '''' andiamo a ottenere il codice conto coerente
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        '''' corrispettivo progetto correntel'occasione.
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TRIddate.Text
        rrcd4.Fields("IdValuta").Value = I_PD_Variabili.PD_Val
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TRAmountInCurr.Text
        ' europrelievi takes TRGrossTransferred as typed, while the net figures elsewhere are
        ' rounded to 2 decimals.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TRGrossTransferred.Text


        ' A negative amount here becomes a deposit on the bank account.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrOperazione
        rrcd4.Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR

        rrcd4.Fields("IdSedeCompetenza").Value = I_PD_Variabili.PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm



        '''' andiamo a bacare il codice ets e l'eventuale flag per la gestione conti badge
        'verificaimo se forzare il contatto sulla riga
        On Error Resume Next
        ' The contact and badge checks look up this row's own account, so their outcome can differ
        ' from the first row's.
        If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = I_PD_Variabili.PD_Contatto
        ''''verifichiamo se usare il contatto come badge

        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge


        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' TassoLocoStringa and ISoValutaloco come from the first row's lookup; IdValuta here is
        ' the same PD_Val, so the rate matches this row's currency.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoLocoStringa
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoLocoStringa
        rrcd4.Fields("IsoValuta").Value = ISoValutaloco

        rrcd4.Fields("TassoCambio").Value = 1 / TassoLocoStringa
        rrcd4.Fields("Dividi").Value = 1

        On Error GoTo Gest_Err
        rrcd4.Update()


        '''' facciamo il da pagare transfers
        If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
            ' The charge row is written only when TRTransfersChargeVal holds a value, the same
            ' test that reduced the first row's deposit. The charge therefore moves from that row
            ' to this one rather than disappearing.
            rrcd4.AddNew() '''' si possono bacare indistitamente la cassa che la banca , lo annulleremo a visualizzazione
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrOperazione
            '''' trattasi di valuta essendo quella dell acontocorrente e non spese progetto
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpese)
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("Description").Value = I_PD_Fondi.TRDescrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""


            rrcd4.Fields("idconto").Value = I_PD_Variabili.PD_ContoSpese

            '''' andiamo a ottenere il codice conto coerente
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            '''' corrispettivo progetto correntel'occasione.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("IdValuta").Value = I_PD_Variabili.PD_Val
            ' Only this row sets IdProgettoAdmin, and it takes PD_Contatto.
            rrcd4.Fields("IdProgettoAdmin").Value = I_PD_Variabili.PD_Contatto

            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importoprelievi").Value = 0

            ' The currency deposit is the charge itself, for example 15.
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TRTransfersChargeVal.Text

            ' The euro charge is gross minus the rounded net, rounded again: gross 1000.00 and net
            ' 984.996 give 1000.00 - 985.00 = 15.00. This makes the first and third rows add up to
            ' the gross withdrawn in the second.
            rrcd4.Fields("eurodepositi").Value = Math.Round(I_PD_Fondi.TRGrossTransferred.Text - Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2), 2)





            rrcd4.Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = I_PD_Variabili.PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm

            ' A negative charge ends on the withdrawal side.
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            '''' -----------  controllo contatto se contatto specifico forzato
            'verificaimo se forzare il contatto sulla riga
            On Error Resume Next
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = I_PD_Variabili.PD_Contatto
            ''''verifichiamo se usare il contatto come badge

            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0                               ''''mane la logica per nassuna valuta xche il forzatore lo considera come euro e il reimeshing errato
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            ' The charge row reuses the first row's rate, so a charge of 15 at 0.8 gives
            ' Darerendiconto 12.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoLocoStringa
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoLocoStringa
            rrcd4.Fields("IsoValuta").Value = ISoValutaloco

            rrcd4.Fields("TassoCambio").Value = 1 / TassoLocoStringa
            rrcd4.Fields("Dividi").Value = 1

            On Error GoTo Gest_Err
            rrcd4.Update()
        End If


        '''' concludiamo con il da pagare

        If I_PD_Variabili.PD_Val <> 1001 Then

            '''' facciamo il da pagare transfers
            rrcd4.AddNew() '''' si possono bacare indistitamente la cassa che la banca , lo annulleremo a visualizzazione
            ' Transfers pair, written only when PD_Val is not 1001. This row deposits on the
            ' F_ContoTransfers account, and the next withdraws the same amounts from the
            ' F_ContoInvii account, so together they net to zero.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("Description").Value = I_PD_Fondi.TRDescrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_ContoTransfers()

            '''' andiamo a ottenere il codice conto coerente
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            '''' corrispettivo progetto correntel'occasione.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.TRIddate.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' These are the same amounts as the first row: the currency amount less any charge,
            ' and the euro net rounded to 2 decimals.
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TRAmountInCurr.Text

            If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
                rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TRAmountInCurr.Text - I_PD_Fondi.TRTransfersChargeVal.Text + 0.0
            End If

            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)
            rrcd4.Fields("europrelievi").Value = 0
            ' IdValuta is set after the amounts here, but still before the rate step that reads
            ' it.
            rrcd4.Fields("IdValuta").Value = I_PD_Variabili.PD_Val


            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If





            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrOperazione
            rrcd4.Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = I_PD_Variabili.PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm


            '''' andiamo a bacare il codice ets e l'eventuale flag per la gestione conti badge
            'verificaimo se forzare il contatto sulla riga
            On Error Resume Next
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = I_PD_Variabili.PD_Contatto
            ''''verifichiamo se usare il contatto come badge

            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Inside this branch IdValuta equals PD_Val, which is not 1001, so this replacement
            ' does not take place here.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            ' A deposit of 985 at rate 0.8 gives Darerendiconto 788 here, matched by
            ' AvereRendiconto 788 on the next row.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoLocoStringa
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoLocoStringa
            rrcd4.Fields("IsoValuta").Value = ISoValutaloco

            rrcd4.Fields("TassoCambio").Value = 1 / TassoLocoStringa
            rrcd4.Fields("Dividi").Value = 1

            On Error GoTo Gest_Err
            rrcd4.Update()



            '''' concludiamo con il da pagare

            '''' facciamo il da pagare transfers
            rrcd4.AddNew() '''' si possono bacare indistitamente la cassa che la banca , lo annulleremo a visualizzazione
            ' Counter-row on the F_ContoInvii account: its withdrawal side carries exactly what
            ' the previous row deposited.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("Description").Value = I_PD_Fondi.TRDescrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_ContoInvii()

            '''' andiamo a ottenere il codice conto coerente
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            '''' corrispettivo progetto correntel'occasione.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.TRIddate.Text
            rrcd4.Fields("IdValuta").Value = I_PD_Variabili.PD_Val

            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TRAmountInCurr.Text

            If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
                ' The charge reduces the withdrawal as it did the deposit: 1000 - 15 = 985,
                ' mirroring the transfers row.
                rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TRAmountInCurr.Text - I_PD_Fondi.TRTransfersChargeVal.Text + 0.0
            End If
            ' The euro withdrawal is the rounded net, matching eurodepositi on the transfers row.
            rrcd4.Fields("europrelievi").Value = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)


            ' Only the withdrawal fields hold amounts here, so a negative value moves to the
            ' deposit side, and the two deposit checks then find it already positive.
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrOperazione
            rrcd4.Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = I_PD_Variabili.PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm

            '''' andiamo a bacare il codice ets e l'eventuale flag per la gestione conti badge
            'verificaimo se forzare il contatto sulla riga
            On Error Resume Next
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = I_PD_Variabili.PD_Contatto
            ''''verifichiamo se usare il contatto come badge

            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' As in the previous row, IdValuta is not 1001 here, so the amounts are left as they
            ' are.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoLocoStringa
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoLocoStringa
            rrcd4.Fields("IsoValuta").Value = ISoValutaloco

            rrcd4.Fields("TassoCambio").Value = 1 / TassoLocoStringa
            rrcd4.Fields("Dividi").Value = 1

            On Error GoTo Gest_Err
            rrcd4.Update()
        End If

        'carichiamo addebito



        rrcd4.Close()

        ' This shows the same number set at the start, now that all rows carrying it are saved.
        I_PD_Fondi.TRNumReg.Text = NrOperazione
        ' P_AggiornaLoco receives the transaction number and the global site id, the same values
        ' stored in numerotransazione and idsede on every row.
        P_AggiornaLoco(NrOperazione, Identificasede.Id_SedeGlobale)

' The normal path falls through into this label and exits, and Resume Gest_Eri lands here too.
' Gest_Err is therefore reached only by an error jump.
Gest_Eri:
        Exit Sub
Gest_Err:
        MsgBox(Err.Description)
        ' The State test covers errors raised before the recordset was opened. When a row is still
        ' pending from AddNew, CancelUpdate discards it before Close.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Resume Gest_Eri

    End Sub


End Module
