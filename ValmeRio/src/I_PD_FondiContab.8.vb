' Posts a funds transfer entered on the I_PD_Fondi form as one double-entry journal entry in
' partitadoppia, with every row sharing one journal number and one database transaction. Amounts
' come from the form's text boxes, while accounts, currency, projects, sites, contact and badge
' come from the PD_ module values, which are read here and so must be set before the call. Two
' rows are always written: the sending account and PD_ContoBanca. A third row is added when a
' transfer charge is entered, and two offsetting rows are added when the currency is not 1001. The
' reporting rate is looked up once and reused for every row.
Partial Module I_PD_FondiContab

    Public Sub FI_PDTRAggiorna_Lgg()
        Dim Progressivo_Primanota As Double
        Dim ValRend As String
        Dim ValoreReport As Object
        Dim ValoreRendiconto As Decimal
        Close_rrcd()

        Dim Identificativo As Double
        Identificativo = Id_SedeGlobale

        ' The journal number computed here is the one given to every row of this entry, written to
        ' NumeroTransazione and passed to P_AggiornaLoco at the end.
        AggiornaProgressivoPrimaNota(Progressivo_Primanota)


        ' The number is shown before the transaction starts and is written again after the commit.
        I_PD_Fondi.TRNumReg.Text = Progressivo_Primanota
        cn.BeginTrans()
        ' Until the On Error Resume Next below, an error jumps to Errore_Riga_Primanota, which
        ' reports it and cancels the whole entry.
        On Error GoTo Errore_Riga_Primanota
        ' The filter only serves to open the table with a keyset cursor and pessimistic locks so
        ' rows can be appended; the code only adds rows and edits none that the query returns.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' First row: the sending account from F_ContoInvii receives the amount net of any charge.
        rrcd4.AddNew()

        rrcd4!idProgetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
        rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
        rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!IdConto = F_ContoInvii()

        ' idGruppo depends on the account, so it must be set after IdConto; each later row repeats
        ' this order.
        rrcd4!idGruppo = Conto_Collegato(rrcd4!iDconto)

        rrcd4!IdContatto = 0


        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0

        ' Worked example: amount 1000 and charge 20 give a currency deposit of 980. With an empty
        ' charge field, as judged by IsNt, the full 1000 stays.
        rrcd4!importodepositi = I_PD_Fondi.TRAmountInCurr.Text
        If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
            rrcd4!importodepositi = CDbl(I_PD_Fondi.TRAmountInCurr.Text) - CDbl(I_PD_Fondi.TRTransfersChargeVal.Text) + 0
        End If
        rrcd4!importoprelievi = 0


        ' The net euro figure is rounded to 2 decimals here. The charge row later subtracts this
        ' same rounded value from the gross, so the euro deposits add up exactly to the bank row's
        ' euro withdrawal.
        rrcd4!eurodepositi = Math.Round((CDbl(I_PD_Fondi.TRNetTransferred.Text)), 2)
        rrcd4!europrelievi = 0

        rrcd4!IdValuta = PD_Val

        ' These four checks turn negative amounts into positive ones on the other side.
        ' Withdrawals are checked before deposits, so a value moved from withdrawal to deposit is
        ' already positive and is not moved back. For example, a deposit of -50 becomes a
        ' withdrawal of 50 and a deposit of 0.
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If


        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!Definito = True

        rrcd4!reportLocked = 0
        rrcd4!ETsLocked = 0


        rrcd4!IdSede = Id_SedeGlobale
        rrcd4!NumeroTransazione = Progressivo_Primanota

        rrcd4!IdProgettorendiconto = PD_ProgR
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!IdSedeAmm = PD_SedeAmm

        ' From here until the error handler is set again before Update, a failing statement is
        ' skipped and execution continues with the next one.
        On Error Resume Next
        ' The contact is stored only for accounts that F_UsaContatto accepts. A badge account then
        ' overrides this, clearing the contact and storing N_Badge instead.
        If F_UsaContatto(rrcd4!iDConto) = True Then
            rrcd4!IdContatto = PD_Contatto
        End If

        If F_UsaBadge(rrcd4!IdConto) = True Then
            rrcd4!IdContatto = 0
            rrcd4!Badge = N_Badge
        End If


        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' For currency 1001 the currency columns are overwritten with the euro columns, so both
        ' pairs hold the same figures. With 980 and 890.46 the row ends with 890.46 in both
        ' deposit columns.
        If rrcd4!idValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        ' Multiplying by zero always leaves DValuta and AValuta at 0, whatever the amounts.
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        ' The rate is looked up by the row currency's string, the report date and the reporting
        ' project. ValRend is then reused to hold the ISO code of the reporting project's
        ' currency. That code, not the row currency, is what IsoValuta receives on every row.
        ValRend = StringaValuta(rrcd4!idValuta)
        ValoreRendiconto = F_TassoRendiconto(ValRend, rrcd4!DataReport, rrcd4!IdProgettorendiconto)

        ValoreReport = F_ValutaReport(rrcd4!IdProgettorendiconto)
        ValRend = F_ValutaIso(ValoreReport)
        ' A missing rate is treated as 1, so the reporting amounts equal the row amounts and
        ' TassoCambio is 1.
        If IsNt(ValoreRendiconto) = True Then
            ValoreRendiconto = 1
        End If
        ' Reporting amounts are the currency amounts times the rate, taken after the 1001 copy
        ' above, so for currency 1001 they are based on the euro figures.
        rrcd4!Darerendiconto = rrcd4!importodepositi * ValoreRendiconto
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * ValoreRendiconto

        rrcd4!IsoValuta = ValRend
        ' TassoCambio stores the inverse of the rate. Because Resume Next is active, a failing
        ' division here is skipped instead of ending the entry.
        rrcd4!TassoCambio = 1 / ValoreRendiconto
        rrcd4!dividi = 1
        ' Restoring the handler before Update means a failed save still rolls back the whole
        ' entry.
        On Error GoTo Errore_Riga_Primanota
        rrcd4.Update()
        ' Second row: the bank account PD_ContoBanca pays out the full amount. Its withdrawal in
        ' currency and in euros balances the deposits of the first row and the optional charge
        ' row.
        rrcd4.AddNew()

        rrcd4!IdProgetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
        rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!IdConto = PD_ContoBanca

        rrcd4!idGruppo = Conto_Collegato(rrcd4!iDconto)

        rrcd4!IdContatto = 0


        rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
        rrcd4!IdValuta = PD_Val
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!Definito = True

        rrcd4!reportLocked = 0
        rrcd4!ETsLocked = 0

        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0

        rrcd4!importoprelievi = I_PD_Fondi.TRAmountInCurr.Text
        ' The euro withdrawal is the gross figure. Example: gross 900 balances a first row of
        ' 890.46 plus a charge row of 9.54.
        rrcd4!europrelievi = I_PD_Fondi.TRGrossTransferred.Text
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If


        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If

        rrcd4!IdSede = Id_SedeGlobale
        rrcd4!NumeroTransazione = Progressivo_Primanota

        rrcd4!IdProgettorendiconto = PD_ProgR
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!IdSedeAmm = PD_SedeAmm

        On Error Resume Next
        If F_UsaContatto(rrcd4!iDConto) = True Then
            rrcd4!IdContatto = PD_Contatto
        End If

        If F_UsaBadge(rrcd4!IdConto) = True Then
            rrcd4!IdContatto = 0
            rrcd4!Badge = N_Badge
        End If

        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!idValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        ' The rate and ISO code found for the first row are reused unchanged here and on every
        ' later row.
        rrcd4!Darerendiconto = rrcd4!importodepositi * ValoreRendiconto
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * ValoreRendiconto

        rrcd4!IsoValuta = ValRend
        rrcd4!TassoCambio = 1 / ValoreRendiconto
        rrcd4!dividi = 1
        On Error GoTo Errore_Riga_Primanota
        rrcd4.Update()
        ' The charge row is written only when IsNt says the charge field holds a value, the same
        ' test that reduced the first row's amount.
        If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
            rrcd4.AddNew()

            rrcd4!IdSede = Id_SedeGlobale
            rrcd4!NumeroTransazione = Progressivo_Primanota
            ' Unlike the other rows, this one takes its project from the charge account through
            ' Progetto_Collegato, and it is the only row that sets IdProgettoAdmin.
            rrcd4!idProgetto = Progetto_Collegato(PD_ContoSpese)

            rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
            rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
            rrcd4!Ref_Nr = ""
            rrcd4!IdConto = PD_ContoSpese

            rrcd4!idGruppo = Conto_Collegato(rrcd4!iDconto)

            rrcd4!IdContatto = 0

            rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
            rrcd4!IdValuta = PD_Val

            rrcd4!IdProgettoAdmin = PD_Contatto
            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!Definito = True

            rrcd4!reportLocked = 0
            rrcd4!ETsLocked = 0

            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = 0
            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = 0

            rrcd4!importoprelievi = 0
            ' The currency charge is the entered value: 20 in the example, so 980 + 20 matches the
            ' bank's 1000.
            rrcd4!importodepositi = I_PD_Fondi.TRTransfersChargeVal.Text
            ' The euro charge is the remainder of the gross after the rounded net: round(900 -
            ' 890.46, 2) = 9.54. This keeps the euro side in balance without a separate conversion
            ' of the charge.
            rrcd4!eurodepositi = Math.Round(CDbl(I_PD_Fondi.TRGrossTransferred.Text) - Math.Round((CDbl(I_PD_Fondi.TRNetTransferred.Text)), 2), 2)

            rrcd4!IdProgettorendiconto = PD_ProgR
            rrcd4!IdSedeCompetenza = PD_SedeCom
            rrcd4!IdSedeAmm = PD_SedeAmm

            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
                rrcd4!importoprelievi = 0
            End If

            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0
            End If


            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0
            End If

            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
                rrcd4!eurodepositi = 0
            End If

            On Error Resume Next
            If F_UsaContatto(rrcd4!iDConto) = True Then
                rrcd4!IdContatto = PD_Contatto
            End If

            If F_UsaBadge(rrcd4!IdConto) = True Then
                rrcd4!IdContatto = 0
                rrcd4!Badge = N_Badge
            End If

            On Error Resume Next
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!idValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!importoprelievi * 0

            rrcd4!Darerendiconto = rrcd4!importodepositi * ValoreRendiconto
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * ValoreRendiconto
            rrcd4!IsoValuta = ValRend
            rrcd4!TassoCambio = 1 / ValoreRendiconto
            rrcd4!dividi = 1
            On Error GoTo Errore_Riga_Primanota
            rrcd4.Update()
        End If
        ' For currencies other than 1001, two more rows are written that cancel each other. The
        ' transfers account receives the net amount and the sending account gives up the same
        ' amount, so the entry's totals stay balanced.
        If PD_Val <> 1001 Then
            rrcd4.AddNew()

            rrcd4!idProgetto = 10000001
            rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
            rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
            rrcd4!Ref_Nr = ""
            rrcd4!IdConto = F_ContoTransfers()

            rrcd4!idGruppo = Conto_Collegato(rrcd4!iDconto)

            rrcd4!IdContatto = 0


            rrcd4!DataReport = I_PD_Fondi.TRIddate.Text

            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = 0
            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = 0

            ' Same amounts as the first row: 980 in currency and the rounded net 890.46 in euros
            ' in the example.
            rrcd4!importodepositi = I_PD_Fondi.TRAmountInCurr.Text
            If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
                rrcd4!importodepositi = CDbl(I_PD_Fondi.TRAmountInCurr.Text) - CDbl(I_PD_Fondi.TRTransfersChargeVal.Text) + 0
            End If
            rrcd4!importoprelievi = 0


            rrcd4!eurodepositi = Math.Round((CDbl(I_PD_Fondi.TRNetTransferred.Text)), 2)
            rrcd4!europrelievi = 0

            ' IdValuta is set after the amounts here, but before the 1001 check reads it, so that
            ' check still sees the right currency.
            rrcd4!IdValuta = PD_Val

            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
                rrcd4!importoprelievi = 0
            End If

            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0
            End If

            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0
            End If

            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
                rrcd4!eurodepositi = 0
            End If

            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!Definito = True

            rrcd4!reportLocked = 0
            rrcd4!ETsLocked = 0

            rrcd4!IdSede = Id_SedeGlobale
            rrcd4!NumeroTransazione = Progressivo_Primanota

            rrcd4!IdProgettorendiconto = PD_ProgR
            rrcd4!IdSedeCompetenza = PD_SedeCom
            rrcd4!IdSedeAmm = PD_SedeAmm

            On Error Resume Next
            If F_UsaContatto(rrcd4!iDConto) = True Then
                rrcd4!IdContatto = PD_Contatto
            End If

            If F_UsaBadge(rrcd4!IdConto) = True Then
                rrcd4!IdContatto = 0
                rrcd4!Badge = N_Badge
            End If

            On Error Resume Next
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!idValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!importoprelievi * 0


            rrcd4!Darerendiconto = rrcd4!importodepositi * ValoreRendiconto
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * ValoreRendiconto

            rrcd4!IsoValuta = ValRend
            rrcd4!TassoCambio = 1 / ValoreRendiconto
            rrcd4!dividi = 1
            On Error GoTo Errore_Riga_Primanota
            rrcd4.Update()

            ' Fifth row: the sending account from F_ContoInvii, this time on the withdrawal side
            ' with the same net figures, offsetting the transfers row above.
            rrcd4.AddNew()

            rrcd4!IdProgetto = 10000001
            rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
            rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
            rrcd4!Ref_Nr = ""
            rrcd4!IdConto = F_ContoInvii()

            rrcd4!idGruppo = Conto_Collegato(rrcd4!iDconto)

            rrcd4!IdContatto = 0


            rrcd4!DataReport = I_PD_Fondi.TRIddate.Text


            rrcd4!IdValuta = PD_Val
            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!Definito = True

            rrcd4!reportLocked = 0
            rrcd4!ETsLocked = 0

            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = 0
            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = 0

            rrcd4!importoprelievi = I_PD_Fondi.TRAmountInCurr.Text
            If IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) = False Then
                rrcd4!importoprelievi = CDbl(I_PD_Fondi.TRAmountInCurr.Text) - CDbl(I_PD_Fondi.TRTransfersChargeVal.Text) + 0
            End If
            ' The euro withdrawal uses the same 2-decimal rounding as the transfers row, so the
            ' two rows cancel exactly.
            rrcd4!europrelievi = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)

            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
                rrcd4!importoprelievi = 0
            End If

            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0
            End If


            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0
            End If

            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
                rrcd4!eurodepositi = 0
            End If

            rrcd4!IdSede = Id_SedeGlobale
            rrcd4!NumeroTransazione = Progressivo_Primanota

            rrcd4!IdProgettorendiconto = PD_ProgR
            rrcd4!IdSedeCompetenza = PD_SedeCom
            rrcd4!IdSedeAmm = PD_SedeAmm

            On Error Resume Next
            If F_UsaContatto(rrcd4!iDConto) = True Then
                rrcd4!IdContatto = PD_Contatto
            End If

            If F_UsaBadge(rrcd4!IdConto) = True Then
                rrcd4!IdContatto = 0
                rrcd4!Badge = N_Badge
            End If

            On Error Resume Next
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!idValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!importoprelievi * 0

            rrcd4!Darerendiconto = rrcd4!importodepositi * ValoreRendiconto
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * ValoreRendiconto

            rrcd4!IsoValuta = ValRend
            rrcd4!TassoCambio = 1 / ValoreRendiconto
            rrcd4!dividi = 1
            On Error GoTo Errore_Riga_Primanota
            rrcd4.Update()
        End If
        ' All rows are saved; closing the recordset before the commit ends the pessimistic locks
        ' it held.
        rrcd4.Close()
        cn.CommitTrans()
        ' After the commit, errors no longer roll anything back. A failure in the display update
        ' or in P_AggiornaLoco is skipped, and the saved entry stays.
        On Error Resume Next
        I_PD_Fondi.TRNumReg.Text = Progressivo_Primanota

        P_AggiornaLoco(Progressivo_Primanota, Id_SedeGlobale)

Fine_Riga_Primanota:
        Exit Sub
        Resume Fine_Riga_Primanota
Errore_Riga_Primanota:
        ' The error is shown and every row of this entry is discarded, so no partial entry is saved.
        MsgBox(Err.Description)
        ' The recordset may not be open if the failure came from Open itself. A row still pending
        ' from AddNew is cancelled first, so Close does not try to save it.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        cn.RollbackTrans()
        ' Resuming at the exit label clears the error state and leaves the routine through Exit
        ' Sub.
        Resume Fine_Riga_Primanota
    End Sub

End Module
