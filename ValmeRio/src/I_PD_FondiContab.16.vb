' Posts a funds transfer as a set of double-entry rows. It first derives an exchange rate and a
' bank difference from the form's gross, net and received amounts, then takes a transaction
' number. It inserts four rows into partitadoppia through the shared recordset rrcd4, or five when
' bank charges are entered, and finally one linking row into partitadoppiaCollegate through rrcd3.
' Every row takes its dates, description, currency PD_Val, site ids and reporting project from the
' I_PD_Fondi form and module-level values, and all rows carry the same transaction number. The
' calculation must run first because the loan and charge rows use the received amount and bank
' difference it leaves in module variables.
Imports ADODB

Partial Module I_PD_FondiContab
    Public Sub IPR_LGG_HqToHq()
        ' Starts at 0 and is passed to AggiornaProgressivoPrimaNota; the value it holds afterwards
        ' is shown to the user, stamped as numerotransazione on every row and written to IPR_NrTr.
        Dim Ipr_Nrtr As Double

        ' The rate is gross over net, rounded to 6 places and written back to the form; the next
        ' line reads that rounded text back, so later amounts use the rounded rate. Example: gross
        ' 5500 and net 100 give 55. A non-numeric box makes CDbl throw here, before any error
        ' handler is set, so the error reaches the caller with nothing written.
        I_PD_Fondi.IPR_ExcRate.Text = Math.Round(CDbl(I_PD_Fondi.IPR_Grossbirr.Text) / CDbl(I_PD_Fondi.IPR_NetTransferred.Text), 6)
        ' Converts the received amount back with that rate: received 5390 / 55 = 98, rounded to 2
        ' places on the next line.
        C_IPR_Received = CDbl(I_PD_Fondi.IPR_Received.Text) / CDbl(I_PD_Fondi.IPR_ExcRate.Text)
        C_IPR_Received = Math.Round(C_IPR_Received, 2)
        IPR_C_Transferred = FormatNumber(I_PD_Fondi.IPR_NetTransferred.Text, 2)
        C_IPR_Received = FormatNumber(C_IPR_Received, 2)
        ' The bank difference is net transferred minus converted received, both cut to 2 decimals
        ' first: 100 − 98 = 2. It feeds the loan row (100 − 2 = 98) and the charge row (2), so in
        ' euro those two rows add back up to the 100 withdrawn in the bank row.
        IPR_VBank = FormatNumber(IPR_C_Transferred - C_IPR_Received, 2)
        ' When IsNothing.IsNt returns True for the bank-charges text, the whole net amount counts
        ' as received and the difference becomes 0. The same test, negated, skips the charge row
        ' further down.
        If IsNothing.IsNt(I_PD_Fondi.IPR_Bankcharges.Text) = True Then
            C_IPR_Received = IPR_C_Transferred
            IPR_VBank = 0
        End If

        AggiornaProgressivoPrimaNota(Ipr_Nrtr)

        I_PD_Fondi.IPR_NrTr.Text = Ipr_Nrtr

        ' The number is shown before any row is written, so the user sees it even if a later
        ' insert fails.
        MsgBox(S_InfoRcdNr() & Ipr_Nrtr)

        ' Opened keyset with pessimistic locking so that AddNew and Update can insert through it.
        ' The filter on idtransazione = 0 limits the rows fetched, and every insert below goes
        ' through this one cursor until it is closed.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' First row, for the bank account PD_ContoBancaC, on the withdrawal side. The local amount
        ' is the gross figure, or the net figure when PD_Val is 1001. The euro amount is the net
        ' figure.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IPR_IddataBilancio.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        If I_PD_Fondi.IPR_Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoBancaC
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("importodepositi").Value = 0
        If PD_Val <> 1001 Then rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IPR_Grossbirr.Text
        If PD_Val = 1001 Then rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IPR_NetTransferred.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.IPR_NetTransferred.Text
        ' Sign normalisation: a negative amount is moved, made positive, into the opposite column
        ' of the same pair. Because one column of each pair starts at 0, each pair ends with one
        ' non-negative value. Example: importoprelievi −50 becomes importodepositi 50 and
        ' importoprelievi 0.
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
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Ipr_Nrtr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local columns are overwritten with the euro ones after
        ' normalisation, so both pairs hold the same figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        Dim cambioR As Decimal
        ' The reporting rate is looked up once, from this row's currency, report date and
        ' reporting project, and cambioR is reused by every later row. Those rows set the same
        ' PD_Val, IPR_Iddate and PD_ProgR, so the inputs match.
        cambioR = F_TassoPd(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Reporting amounts are the local amounts times cambioR, and TassoCambio stores its
        ' inverse. With cambioR 0.5, a 5500 withdrawal gives AvereRendiconto 2750 and TassoCambio
        ' 2. A cambioR of 0 makes the Decimal division 1 / cambioR throw.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * cambioR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * cambioR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / cambioR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Second row, for the loan account PD_ContoPrestitiPr, on the deposit side. The local
        ' amount is the received figure, or net minus the bank difference when PD_Val is 1001. The
        ' euro amount is net minus the difference, which is 98 in the example.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IPR_IddataBilancio.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        If I_PD_Fondi.IPR_Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoPrestitiPr
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_Val <> 1001 Then rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IPR_Received.Text
        If PD_Val = 1001 Then rrcd4.Fields("importodepositi").Value = IPR_C_Transferred - IPR_VBank
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = IPR_C_Transferred - IPR_VBank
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
        rrcd4.Fields("numerotransazione").Value = Ipr_Nrtr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        ' From here to the end of the method, a failing statement stops the method: the handler
        ' drops the pending row, closes rrcd4 and raises the error to the caller. A failed field
        ' assignment or Update on this row or a later row stops the remaining rows and the linked
        ' record.
        On Error GoTo IPR_LGG_HqToHq_Err
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * cambioR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * cambioR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / cambioR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()


        If IsNothing.IsNt(I_PD_Fondi.IPR_Bankcharges.Text) = False Then


            ' Charge row, added only when bank charges were entered. Its project comes from
            ' Progetto_Collegato for the charge account instead of the fixed project id, and it
            ' uses a fixed description. It is the only row that sets IdProgettoAdmin. The local
            ' deposit is the typed bank-charges text, or the computed difference for 1001, while
            ' the euro deposit is always the difference. This row has no sign step, so its amounts
            ' go in as given.
            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpeseC)
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IPR_IddataBilancio.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IPR_Iddate.Text
            rrcd4.Fields("DataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Description").Value = "Bank service charge for Transfers "
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = PD_ContoSpeseC
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("IdProgettoAdmin").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            If PD_Val <> 1001 Then rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IPR_Bankcharges.Text
            If PD_Val = 1001 Then rrcd4.Fields("importodepositi").Value = IPR_VBank
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = IPR_VBank
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = Ipr_Nrtr
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            On Error GoTo IPR_LGG_HqToHq_Err
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * cambioR
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * cambioR
            rrcd4.Fields("IsoValuta").Value = C_valR
            rrcd4.Fields("TassoCambio").Value = 1 / cambioR
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

        End If

        ' Fourth row, for the F_ContoInvii() account, takes the same withdrawal amounts as the
        ' bank row. The fifth row puts the same figures as deposits on F_ContoTransfers(), so
        ' these two rows offset each other in both currencies.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IPR_IddataBilancio.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        If I_PD_Fondi.IPR_Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("importodepositi").Value = 0
        If PD_Val <> 1001 Then rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IPR_Grossbirr.Text
        If PD_Val = 1001 Then rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IPR_NetTransferred.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.IPR_NetTransferred.Text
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
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Ipr_Nrtr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error GoTo IPR_LGG_HqToHq_Err
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * cambioR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * cambioR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / cambioR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Fifth row: the deposit-side mirror of the fourth, with the gross or net local amount and
        ' the net euro amount, normalised and converted the same way.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IPR_IddataBilancio.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.IPR_Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        If I_PD_Fondi.IPR_Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = I_PD_Fondi.IPR_Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_Val <> 1001 Then rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IPR_Grossbirr.Text
        If PD_Val = 1001 Then rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IPR_NetTransferred.Text
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.IPR_NetTransferred.Text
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
        rrcd4.Fields("numerotransazione").Value = Ipr_Nrtr
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error GoTo IPR_LGG_HqToHq_Err
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * cambioR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * cambioR
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / cambioR
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Ends the inserts. The error handler stays active after this, but it checks State, so a
        ' later error only rethrows without touching the closed rrcd4.
        rrcd4.Close()

        ' The linking record below reads this box, so it must hold the number before that block
        ' runs.
        I_PD_Fondi.IPR_NrTr.Text = Ipr_Nrtr

        ' Runs after all rows are saved and receives the same transaction number and site id as
        ' the rows.
        P_AggiornaLoco(Ipr_Nrtr, Id_SedeGlobale)
L0:

        Close_rrcd()

        ' Linking record: one row in partitadoppiaCollegate tagged with the form name
        ' TransfersInviaPR, with the three other transaction numbers left at 0.
        With rrcd3
            sql = "select * from partitadoppiaCollegate  where numerotransazione = 0"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            .AddNew()

            .Fields("Form").Value = "TransfersInviaPR"
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            ' numerotransazione is filled from the form only when IsNothing.IsNt returns False for
            ' the IPR_NrTr text; otherwise it stays at the 0 set above.
            If IsNothing.IsNt(I_PD_Fondi.IPR_NrTr.Text) = False Then .Fields("numerotransazione").Value = I_PD_Fondi.IPR_NrTr.Text

            .Update()
            .Close()

        End With

        ' Keeps the normal path from running into the handler below.
        Exit Sub
        Resume L0
IPR_LGG_HqToHq_Err:
        ' The exception is captured before the cleanup calls and rethrown after them, so the
        ' caller receives the error that stopped the posting.
        Dim IPR_Errore As Exception = Err.GetException()
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' A pending AddNew is discarded before Close; with no edit in progress the handler
            ' goes straight to Close.
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Throw IPR_Errore
    End Sub

End Module
