' Posts one transfer as a set of double-entry rows in the partitadoppia table. Amounts, date and
' description come from the I_PD form; account, currency, project and site values come from
' module-level variables. TRPAggiorna_Lgg first gets a registration number and opens one keyset
' recordset. It then appends a deposit row on the transfers account and a withdrawal row on the
' bank account, a charges row when a transfer charge is entered, and one more deposit/withdrawal
' pair when PD_Val is not 1001. Every row carries the same registration number, site and reporting
' project and shares a reporting rate looked up once. After closing the recordset it shows the
' number and passes it to four follow-up procedures.
Partial Module I_PD_Contab
    Public Sub TRPAggiorna_Lgg()
        ' RegSuccessiva holds the registration number shared by all rows posted here. It goes into
        ' numerotransazione on each row, into the form field, into the message and into the four
        ' follow-up calls at the end.
        Dim RegSuccessiva As Double
        ' Close_rrcd runs before any recordset work. rrcd4 is opened below and closed again before
        ' the follow-up calls, so this procedure owns it between those two points.
        Close_rrcd()
        Dim SedeEsecuzione As Double

        ' The site is read once and written into idsede on every row. The message and follow-up
        ' calls at the end read Id_SedeGlobale again directly.
        SedeEsecuzione = Id_SedeGlobale

        ' RegSuccessiva is read straight after this call and used unchanged for every row. Nothing
        ' else in this procedure assigns it, so its value must be set by this call.
        AggiornaProgressivoPrimaNota(RegSuccessiva)

        I_PD.TRPNumReg.Text = RegSuccessiva

        ' The filter is used only to get an updatable recordset on partitadoppia for AddNew. No
        ' row it returns is read or edited here.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' A keyset cursor with pessimistic locking is opened once and reused for every
        ' AddNew/Update pair that follows, all on the connection cn.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' First row: the deposit side on the transfers account. It holds the currency amount after
        ' the transfer charge is taken off, and the net euro figure.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.TRPIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD.TRPIddate.Text
        rrcd4.Fields("DataReport").Value = I_PD.TRPIddate.Text
        rrcd4.Fields("Description").Value = I_PD.TRPDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = TRPC_ContoTransfers
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0

        ' Contact and badge are decided per account. The badge check runs second and resets
        ' IdContatto to 0, so a row whose account uses a badge never keeps the contact, even when
        ' the contact check also passed.
        If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("IdContatto").Value = PD_Contatto
        End If


        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("IdContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        ' All four amount columns are zeroed first, so the columns this row does not fill hold 0
        ' when the sign checks below compare them.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0


        ' The text fields are converted to numbers implicitly, and non-numeric text raises a
        ' conversion error here. With a charge, the currency deposit is amount minus charge, e.g.
        ' 1000 - 15 = 985. The charges row below deposits the 15, so deposits match the 1000
        ' withdrawn on the bank row.
        rrcd4.Fields("importodepositi").Value = I_PD.TRPAmountInCurr.Text
        If IsNt(I_PD.TRPTransfersChargeVal.Text) = False Then
            rrcd4.Fields("importodepositi").Value = I_PD.TRPAmountInCurr.Text - I_PD.TRPTransfersChargeVal.Text + 0
        End If


        rrcd4.Fields("importoprelievi").Value = 0
        ' Math.Round rounds half to even, so 0.125 becomes 0.12. The charges row subtracts this
        ' same rounded net figure, which keeps the euro deposits equal to the gross withdrawal.
        rrcd4.Fields("eurodepositi").Value = Math.Round(CDbl(I_PD.TRPNetTransferred.Text), 2)
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val

        ' These four checks move a negative value to the opposite column as a positive one.
        ' Withdrawal checks run before deposit checks. For example, a charge of 15 on an amount of
        ' 10 leaves importodepositi at -5, which becomes importoprelievi 5 with importodepositi 0.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = SedeEsecuzione
        rrcd4.Fields("numerotransazione").Value = RegSuccessiva
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' When IdValuta equals 1001, the currency columns are overwritten by the euro columns.
        ' This happens after sign normalisation, so the reporting amounts below are computed from
        ' the normalised euro figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value 'sedecom=sedeamm per gestione cambi
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        Dim T_ID_PC As Decimal
        ' The reporting rate and currency code are looked up once, from this row's currency,
        ' report date and reporting project. Every later row sets the same three values from
        ' PD_Val, the form date and PD_ProgR, so T_ID_PC and Moneta_Report are reused for all of
        ' them.
        T_ID_PC = F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        Dim Moneta_Report As String
        Moneta_Report = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        ' When the lookup gives no usable rate, the rate falls back to 1. Reporting amounts then
        ' equal the currency amounts, and TassoCambio is 1.
        If IsNt(T_ID_PC) = True Then
            T_ID_PC = 1
        End If

        ' Reporting amounts are the currency amounts times the rate, and TassoCambio stores the
        ' inverse of the rate. With T_ID_PC at 0.5, a deposit of 985 gives Darerendiconto 492.5
        ' and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * T_ID_PC
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * T_ID_PC
        rrcd4.Fields("IsoValuta").Value = Moneta_Report
        rrcd4.Fields("TassoCambio").Value = 1 / T_ID_PC
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        ' Update writes the row, and the recordset stays open for the next AddNew.
        rrcd4.Update()

        ' Second row: the withdrawal side on the bank account. It carries the full currency amount
        ' and the gross euro figure, which balance the first row plus the optional charges row.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.TRPIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD.TRPIddate.Text
        rrcd4.Fields("Description").Value = I_PD.TRPDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = PD_ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("DataReport").Value = I_PD.TRPIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("importoprelievi").Value = I_PD.TRPAmountInCurr.Text
        ' Unlike the net figure on the first row, the gross figure is stored without rounding.
        rrcd4.Fields("europrelievi").Value = I_PD.TRPGrossTransferred.Text

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = SedeEsecuzione
        rrcd4.Fields("numerotransazione").Value = RegSuccessiva
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm


        ' From here to the end of the procedure, any runtime error stops the procedure and is
        ' passed to the caller. This covers the later Update calls and the refresh
        ' calls after Close.
        On Error GoTo 0

        If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("IdContatto").Value = PD_Contatto
        End If


        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("IdContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        On Error GoTo 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value 'sedecom=sedeamm per gestione cambi
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' Reuses the rate and currency code from the first row's lookup, including the fallback to
        ' 1.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * T_ID_PC
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * T_ID_PC
        rrcd4.Fields("IsoValuta").Value = Moneta_Report
        rrcd4.Fields("TassoCambio").Value = 1 / T_ID_PC
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Third row, written only when a transfer charge is entered. It deposits the charge on
        ' PD_ContoSpese, so that total deposits still equal the bank withdrawal in both currency
        ' and euro.
        If IsNt(I_PD.TRPTransfersChargeVal.Text) = False Then
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = SedeEsecuzione
            rrcd4.Fields("numerotransazione").Value = RegSuccessiva
            ' The other rows have idprogetto fixed at 10000001. This row instead takes its project
            ' from Progetto_Collegato of the expenses account, and it also records PD_Contatto in
            ' IdProgettoAdmin.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpese)
            rrcd4.Fields("dataTransazione").Value = I_PD.TRPIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD.TRPIddate.Text
            rrcd4.Fields("Description").Value = I_PD.TRPDescrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idconto").Value = PD_ContoSpese
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD.TRPIddate.Text

            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("IdProgettoAdmin").Value = PD_Contatto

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
            rrcd4.Fields("importodepositi").Value = I_PD.TRPTransfersChargeVal.Text


            ' The euro charge is the gross figure minus the rounded net figure, rounded again. For
            ' example, gross 893.50 and net 880.456 give 893.50 - 880.46 = 13.04, and 880.46 +
            ' 13.04 equals the 893.50 withdrawn on the bank row.
            rrcd4.Fields("eurodepositi").Value = Math.Round(I_PD.TRPGrossTransferred.Text - Math.Round(CDbl(I_PD.TRPNetTransferred.Text), 2), 2)

            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            On Error GoTo 0
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("IdContatto").Value = PD_Contatto
            End If
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("IdContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value 'sedecom=sedeamm per gestione cambi
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * T_ID_PC
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * T_ID_PC
            rrcd4.Fields("IsoValuta").Value = Moneta_Report
            rrcd4.Fields("TassoCambio").Value = 1 / T_ID_PC
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
        End If
        ' When PD_Val is not 1001, two more rows are posted: a deposit on the account returned by
        ' F_ContoTransfers and a withdrawal of the same amounts on the account returned by
        ' F_ContoInvii. The pair balances on its own.
        If PD_Val <> 1001 Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD.TRPIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD.TRPIddate.Text
            rrcd4.Fields("Description").Value = I_PD.TRPDescrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""

            ' The account comes from F_ContoTransfers() here, not from TRPC_ContoTransfers as on
            ' the first row. The amounts repeat those of the first row: amount minus charge, and
            ' the rounded net figure.
            rrcd4.Fields("idconto").Value = F_ContoTransfers()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD.TRPIddate.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("importodepositi").Value = I_PD.TRPAmountInCurr.Text
            If IsNt(I_PD.TRPTransfersChargeVal.Text) = False Then
                rrcd4.Fields("importodepositi").Value = I_PD.TRPAmountInCurr.Text - I_PD.TRPTransfersChargeVal.Text + 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = Math.Round(CDbl(I_PD.TRPNetTransferred.Text), 2)
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("IdValuta").Value = PD_Val


            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True

            rrcd4.Fields("idsede").Value = SedeEsecuzione
            rrcd4.Fields("numerotransazione").Value = RegSuccessiva
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm


            On Error GoTo 0
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("IdContatto").Value = PD_Contatto
            End If
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("IdContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value 'sedecom=sedeamm per gestione cambi
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * T_ID_PC
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * T_ID_PC
            rrcd4.Fields("IsoValuta").Value = Moneta_Report
            rrcd4.Fields("TassoCambio").Value = 1 / T_ID_PC
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD.TRPIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD.TRPIddate.Text
            rrcd4.Fields("Description").Value = I_PD.TRPDescrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""

            ' Mirror row: the same net currency and euro amounts as the row above, placed in the
            ' withdrawal columns. A negative value moves to the deposit side, as before.
            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD.TRPIddate.Text

            rrcd4.Fields("IdValuta").Value = PD_Val

            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0

            rrcd4.Fields("Definito").Value = True

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importoprelievi").Value = I_PD.TRPAmountInCurr.Text
            If IsNt(I_PD.TRPTransfersChargeVal.Text) = False Then
                rrcd4.Fields("importoprelievi").Value = I_PD.TRPAmountInCurr.Text - I_PD.TRPTransfersChargeVal.Text + 0
            End If
            rrcd4.Fields("europrelievi").Value = Math.Round(CDbl(I_PD.TRPNetTransferred.Text), 2)


            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            rrcd4.Fields("idsede").Value = SedeEsecuzione
            rrcd4.Fields("numerotransazione").Value = RegSuccessiva
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

            On Error GoTo 0
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("IdContatto").Value = PD_Contatto
            End If
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("IdContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value 'sedecom=sedeamm per gestione cambi
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * T_ID_PC
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * T_ID_PC
            rrcd4.Fields("IsoValuta").Value = Moneta_Report
            rrcd4.Fields("TassoCambio").Value = 1 / T_ID_PC
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
        End If

        ' The recordset is closed only after every Update has run. Any earlier runtime error
        ' leaves the procedure before this point.
        rrcd4.Close()

        I_PD.TRPNumReg.Text = RegSuccessiva

        ' MsgBox is modal, so the follow-up procedures run only after the user dismisses the
        ' message showing the registration number.
        MsgBox(S_InfoRcdNr() & RegSuccessiva)

        ' Each follow-up call receives the registration number and Id_SedeGlobale. This is the
        ' same pair written into numerotransazione and idsede above, as long as Id_SedeGlobale has
        ' not changed since the start.
        P_AggiornaLoco(RegSuccessiva, Id_SedeGlobale)
        AggiornaScadenziari(RegSuccessiva, Id_SedeGlobale, False)
        CheckDifferenceNTransazione(RegSuccessiva, Id_SedeGlobale)
        CheckDifferenceReportNTransazione(RegSuccessiva, Id_SedeGlobale)
L0:
        Exit Sub
        Resume L0
    End Sub


End Module
