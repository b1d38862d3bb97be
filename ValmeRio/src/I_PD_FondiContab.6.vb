' Posts a fund transfer entered on the I_PD_Fondi form as double-entry rows in partitadoppia, all
' sharing one transaction number from AggiornaProgressivoPrimaNota and one site id. TRAggiorna_Lgg
' appends a deposit row on the F_ContoInvii account for the amount net of any transfer charge and
' a withdrawal row on PD_ContoBanca for the full amount. It adds a charge row on PD_ContoSpese
' when a charge is entered and, when PD_Val is not 1001, a deposit on F_ContoTransfers with a
' matching withdrawal on F_ContoInvii. Each row has negative amounts moved to the opposite column,
' report amounts derived from one exchange rate, and contact or badge set by account. Rows are
' saved one at a time with Update, and P_AggiornaLoco runs with the transaction number once all
' are written.
Imports ADODB

Partial Module I_PD_FondiContab

    ''' <summary>
    ''' Reads every amount, date and description as text from the I_PD_Fondi form, and relies on the
    ''' PD_ globals (currency, bank and expense accounts, report project, sites, contact) being set
    ''' before the call.
    ''' </summary>
    Public Sub TRAggiorna_Lgg()
        Dim x As Double
        ' Taken once from Id_SedeGlobale so that every row and the closing P_AggiornaLoco call use
        ' the same site.
        Dim Param_sede As Double
        Close_rrcd()
        Param_sede = Id_SedeGlobale
        ' Whatever value x holds after this call becomes numerotransazione on every row written
        ' below and is shown in TRNumReg.
        Call AggiornaProgressivoPrimaNota(x)

        I_PD_Fondi.TRNumReg.Text = x
        ' The recordset serves only as a target for AddNew and Update; none of the rows the query
        ' returns are read.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        '-----------------
        rrcd4.AddNew()
        ' Fixed project id used by every row except the charge row, which takes its project from
        ' Progetto_Collegato.
        rrcd4!IdProgetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
        rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
        rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = F_ContoInvii()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdContatto = 0
        rrcd4!Importodepositi = 0
        rrcd4!ImportoPrelievi = 0
        rrcd4!EuroDepositi = 0
        rrcd4!EuroPrelievi = 0
        rrcd4!importodepositi = I_PD_Fondi.TRAmountInCurr.Text

        ' With a charge, the deposit is the amount minus the charge: amount 1000 and charge 15
        ' give 985. The charge itself is booked on its own row further down.
        If Not IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) Then rrcd4!importodepositi = CDbl(I_PD_Fondi.TRAmountInCurr.Text) - CDbl(I_PD_Fondi.TRTransfersChargeVal.Text) + 0

        rrcd4!ImportoPrelievi = 0
        ' Euro side uses the net transferred figure rounded to two decimals, not a conversion of
        ' the currency amount.
        rrcd4!EuroDepositi = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)
        rrcd4!europrelievi = 0
        rrcd4!IdValuta = PD_Val

        ' These four checks move any negative value to the opposite column as a positive one.
        ' Withdrawals are checked before deposits, so a value moved into deposits is already
        ' non-negative when deposits are checked.
        If Not rrcd4!ImportoPrelievi >= 0 Then
            rrcd4!importodepositi = rrcd4!ImportoPrelievi * (-1)
            rrcd4!ImportoPrelievi = 0
        End If

        If Not rrcd4!europrelievi >= 0 Then
            rrcd4!EuroDepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If

        ' Only these two checks can change this row, since both withdrawal columns were just set
        ' to zero: a deposit of -985 becomes a withdrawal of 985.
        If Not rrcd4!importodepositi >= 0 Then
            rrcd4!ImportoPrelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If

        If Not rrcd4!EuroDepositi >= 0 Then
            rrcd4!europrelievi = rrcd4!EuroDepositi * (-1)
            rrcd4!EuroDepositi = 0
        End If


        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!definito = True
        rrcd4!ReportLocked = 0
        rrcd4!ETSLocked = 0
        rrcd4!IdSede = Param_sede
        rrcd4!numerotransazione = x

        rrcd4!IdProgettoRendiconto = PD_ProgR
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!IdSedeAmm = PD_SedeAmm

        ' Failures in the contact and badge lookups or writes are skipped, leaving IdContatto at 0
        ' and no badge on the row.
        On Error Resume Next
        If F_UsaContatto(rrcd4!idconto) = True Then rrcd4!IdContatto = PD_Contatto
        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!IdContatto = 0
            rrcd4!badge = N_Badge
        End If

        On Error Resume Next
        rrcd4!Dvaluta = 0
        rrcd4!AValuta = 0

        ' For IdValuta 1001 the currency columns are overwritten with the Euro columns, so both
        ' sides carry the same figures.
        If rrcd4!IdValuta = 1001 Then

            rrcd4!importodepositi = rrcd4!EuroDepositi
            rrcd4!ImportoPrelievi = rrcd4!europrelievi
        End If

        ' Multiplying by zero leaves Dvaluta and AValuta at 0 for any numeric amount.
        rrcd4!Dvaluta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!ImportoPrelievi * 0

        Dim appIso3 As String


        Dim CambioD As Decimal
        ' The rate is looked up once, from the first row's currency, report date and report
        ' project. Every later row has the same three values and reuses it.
        CambioD = F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)


        appIso3 = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        ' When no rate is available, 1 is used, so report amounts equal the currency amounts and
        ' TassoCambio is 1.
        If IsNt(CambioD) Then
            CambioD = 1
        End If
        ' From here a failing write or Update jumps to Errore_lgg instead of being skipped.
        On Error GoTo Errore_lgg
        ' Report amounts are the currency amounts times the rate: deposit 985 at rate 0.5 gives
        ' DaRerendiconto 492.5, and TassoCambio below becomes 2. A rate of zero makes the division
        ' raise and go to Errore_lgg.
        rrcd4!DaRerendiconto = rrcd4!importodepositi * CambioD
        rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * CambioD

        rrcd4!IsoValuta = appIso3
        rrcd4!TassoCambio = 1 / CambioD
        rrcd4!Dividi = 1


        ' Saves the first row before the next AddNew starts a new one on the same recordset.
        rrcd4.Update()
        '-----
        rrcd4.AddNew()
        rrcd4!IdProgetto = 10000001
        rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
        rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
        rrcd4!Ref_Nr = ""
        ' Bank row: the full currency amount and the gross Euro figure are withdrawn, balancing
        ' the first row plus the charge row.
        rrcd4!idconto = PD_ContoBanca
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!IdContatto = 0

        rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
        rrcd4!IdValuta = PD_Val

        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!definito = True
        rrcd4!ReportLocked = 0
        rrcd4!ETSLocked = 0


        rrcd4!importodepositi = 0
        rrcd4!ImportoPrelievi = 0
        rrcd4!EuroDepositi = 0
        rrcd4!europrelievi = 0

        ' The withdrawal is the full amount with no charge subtracted, unlike the first row's
        ' deposit.
        rrcd4!ImportoPrelievi = I_PD_Fondi.TRAmountInCurr.Text
        rrcd4!europrelievi = I_PD_Fondi.TRGrossTransferred.Text

        ' If the form amount is negative, e.g. -1000, the row turns into a deposit of 1000.
        If Not rrcd4!ImportoPrelievi >= 0 Then
            rrcd4!importodepositi = rrcd4!ImportoPrelievi * (-1)
            rrcd4!ImportoPrelievi = 0
        End If

        If Not rrcd4!europrelievi >= 0 Then
            rrcd4!EuroDepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If

        If Not rrcd4!importodepositi >= 0 Then
            rrcd4!ImportoPrelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If

        If Not rrcd4!EuroDepositi >= 0 Then
            rrcd4!europrelievi = rrcd4!EuroDepositi * (-1)
            rrcd4!EuroDepositi = 0
        End If



        rrcd4!IdSede = Param_sede
        rrcd4!numerotransazione = x

        rrcd4!IdProgettoRendiconto = PD_ProgR
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!IdSedeAmm = PD_SedeAmm

        On Error Resume Next
        If F_UsaContatto(rrcd4!idconto) = True Then rrcd4!IdContatto = PD_Contatto
        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!IdContatto = 0
            rrcd4!badge = N_Badge
        End If


        On Error Resume Next
        rrcd4!Dvaluta = 0
        rrcd4!AValuta = 0

        If rrcd4!IdValuta = 1001 Then


            rrcd4!importodepositi = rrcd4!EuroDepositi
            rrcd4!ImportoPrelievi = rrcd4!europrelievi
        End If

        rrcd4!Dvaluta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
        On Error GoTo Errore_lgg


        rrcd4!DaRerendiconto = rrcd4!importodepositi * CambioD
        rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * CambioD

        rrcd4!IsoValuta = appIso3
        rrcd4!TassoCambio = 1 / CambioD
        rrcd4!Dividi = 1


        rrcd4.Update()

        '--------------------------
        If Not IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) Then


            ' Charge row, written only when a charge value is entered. It holds the part of the
            ' bank withdrawal not deposited on the first row.
            rrcd4.AddNew()

            rrcd4!IdSede = Param_sede
            rrcd4!numerotransazione = x
            ' Project comes from the expense account rather than the fixed id used by the other
            ' rows.
            rrcd4!IdProgetto = Progetto_Collegato(PD_ContoSpese)
            rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
            rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
            rrcd4!Ref_Nr = ""
            rrcd4!idconto = PD_ContoSpese
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!IdContatto = 0

            rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
            rrcd4!IdValuta = PD_Val
            ' Only this row sets IdProgettoAdmin, taking the contact global.
            rrcd4!IdProgettoAdmin = PD_Contatto

            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!definito = True
            rrcd4!ReportLocked = 0
            rrcd4!ETSLocked = 0

            rrcd4!importodepositi = 0
            rrcd4!ImportoPrelievi = 0
            rrcd4!EuroDepositi = 0
            rrcd4!europrelievi = 0

            rrcd4!ImportoPrelievi = 0
            rrcd4!importodepositi = I_PD_Fondi.TRTransfersChargeVal.Text

            ' Euro charge is gross minus rounded net, rounded again, so it closes the Euro gap
            ' exactly: gross 1000 and net 984.567 give 984.57 on the first row and 15.43 here,
            ' totalling the bank row's 1000.
            rrcd4!EuroDepositi = Math.Round(CDbl(I_PD_Fondi.TRGrossTransferred.Text) - Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2), 2)

            rrcd4!IdProgettoRendiconto = PD_ProgR
            rrcd4!IdSedeCompetenza = PD_SedeCom
            rrcd4!IdSedeAmm = PD_SedeAmm

            If Not rrcd4!ImportoPrelievi >= 0 Then
                rrcd4!importodepositi = rrcd4!ImportoPrelievi * (-1)
                rrcd4!ImportoPrelievi = 0
            End If

            If Not rrcd4!europrelievi >= 0 Then
                rrcd4!EuroDepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0
            End If

            If Not rrcd4!importodepositi >= 0 Then
                rrcd4!ImportoPrelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0
            End If

            If Not rrcd4!EuroDepositi >= 0 Then
                rrcd4!europrelievi = rrcd4!EuroDepositi * (-1)
                rrcd4!EuroDepositi = 0
            End If

            On Error Resume Next
            If F_UsaContatto(rrcd4!idconto) = True Then rrcd4!IdContatto = PD_Contatto
            If F_UsaBadge(rrcd4!idconto) = True Then
                rrcd4!IdContatto = 0
                rrcd4!badge = N_Badge
            End If


            On Error Resume Next
            rrcd4!Dvaluta = 0
            rrcd4!AValuta = 0

            If rrcd4!IdValuta = 1001 Then

                rrcd4!importodepositi = rrcd4!EuroDepositi
                rrcd4!ImportoPrelievi = rrcd4!europrelievi
            End If

            rrcd4!Dvaluta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
            On Error GoTo Errore_lgg


            rrcd4!DaRerendiconto = rrcd4!importodepositi * CambioD
            rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * CambioD
            rrcd4!IsoValuta = appIso3
            rrcd4!TassoCambio = 1 / CambioD
            rrcd4!Dividi = 1

            rrcd4.Update()

        End If




        '---
        If Not PD_Val = 1001 Then
            ' For currencies other than 1001, two more rows are added. This one repeats the first
            ' row's amounts as a deposit on the F_ContoTransfers account.
            rrcd4.AddNew()
            rrcd4!IdProgetto = 10000001
            rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
            rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
            rrcd4!Ref_Nr = ""
            rrcd4!idconto = F_ContoTransfers()
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!IdContatto = 0
            rrcd4!DataReport = I_PD_Fondi.TRIddate.Text

            rrcd4!importodepositi = 0
            rrcd4!ImportoPrelievi = 0
            rrcd4!EuroDepositi = 0
            rrcd4!europrelievi = 0

            rrcd4!importodepositi = I_PD_Fondi.TRAmountInCurr.Text
            If Not IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) Then rrcd4!importodepositi = CDbl(I_PD_Fondi.TRAmountInCurr.Text) - CDbl(I_PD_Fondi.TRTransfersChargeVal.Text) + 0


            rrcd4!ImportoPrelievi = 0
            rrcd4!EuroDepositi = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)
            rrcd4!europrelievi = 0
            rrcd4!IdValuta = PD_Val

            If Not rrcd4!ImportoPrelievi >= 0 Then
                rrcd4!importodepositi = rrcd4!ImportoPrelievi * (-1)
                rrcd4!ImportoPrelievi = 0
            End If

            If Not rrcd4!europrelievi >= 0 Then
                rrcd4!EuroDepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0
            End If

            If Not rrcd4!importodepositi >= 0 Then
                rrcd4!ImportoPrelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0
            End If

            If Not rrcd4!EuroDepositi >= 0 Then
                rrcd4!europrelievi = rrcd4!EuroDepositi * (-1)
                rrcd4!EuroDepositi = 0
            End If
            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!definito = True
            rrcd4!ReportLocked = 0
            rrcd4!ETSLocked = 0
            rrcd4!IdSede = Param_sede
            rrcd4!numerotransazione = x

            rrcd4!IdProgettoRendiconto = PD_ProgR
            rrcd4!IdSedeCompetenza = PD_SedeCom
            rrcd4!IdSedeAmm = PD_SedeAmm

            On Error Resume Next
            If F_UsaContatto(rrcd4!idconto) = True Then rrcd4!IdContatto = PD_Contatto
            If F_UsaBadge(rrcd4!idconto) = True Then
                rrcd4!IdContatto = 0
                rrcd4!badge = N_Badge
            End If


            On Error Resume Next
            rrcd4!Dvaluta = 0
            rrcd4!AValuta = 0

            If rrcd4!IdValuta = 1001 Then

                rrcd4!importodepositi = rrcd4!EuroDepositi
                rrcd4!ImportoPrelievi = rrcd4!europrelievi
            End If

            rrcd4!Dvaluta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
            On Error GoTo Errore_lgg

            rrcd4!DaRerendiconto = rrcd4!importodepositi * CambioD
            rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * CambioD
            rrcd4!IsoValuta = appIso3
            rrcd4!TassoCambio = 1 / CambioD
            rrcd4!Dividi = 1

            rrcd4.Update()
            '-----
            rrcd4.AddNew()
            rrcd4!IdProgetto = 10000001
            rrcd4!dataTransazione = I_PD_Fondi.TRIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.TRIddate.Text
            rrcd4!Description = I_PD_Fondi.TRDescrizione.Text
            rrcd4!Ref_Nr = ""
            ' Withdraws from F_ContoInvii the same net currency and Euro amounts deposited on it
            ' by the first row, so that account balances out across the transaction.
            rrcd4!idconto = F_ContoInvii()
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!IdContatto = 0

            rrcd4!DataReport = I_PD_Fondi.TRIddate.Text
            rrcd4!IdValuta = PD_Val

            rrcd4!Spunta = 0
            rrcd4!Correzione = 0
            rrcd4!definito = True
            rrcd4!ReportLocked = 0
            rrcd4!ETSLocked = 0

            rrcd4!importodepositi = 0
            rrcd4!ImportoPrelievi = 0
            rrcd4!EuroDepositi = 0
            rrcd4!europrelievi = 0

            ' Net of charge as on the first row, but booked as a withdrawal.
            rrcd4!ImportoPrelievi = I_PD_Fondi.TRAmountInCurr.Text
            If Not IsNt(I_PD_Fondi.TRTransfersChargeVal.Text) Then rrcd4!ImportoPrelievi = CDbl(I_PD_Fondi.TRAmountInCurr.Text) - CDbl(I_PD_Fondi.TRTransfersChargeVal.Text) + 0

            rrcd4!europrelievi = Math.Round(CDbl(I_PD_Fondi.TRNetTransferred.Text), 2)


            If Not rrcd4!ImportoPrelievi >= 0 Then
                rrcd4!importodepositi = rrcd4!ImportoPrelievi * (-1)
                rrcd4!ImportoPrelievi = 0
            End If

            If Not rrcd4!europrelievi >= 0 Then
                rrcd4!EuroDepositi = rrcd4!europrelievi * (-1)
                rrcd4!europrelievi = 0
            End If

            If Not rrcd4!importodepositi >= 0 Then
                rrcd4!ImportoPrelievi = rrcd4!importodepositi * (-1)
                rrcd4!importodepositi = 0
            End If

            If Not rrcd4!EuroDepositi >= 0 Then
                rrcd4!europrelievi = rrcd4!EuroDepositi * (-1)
                rrcd4!EuroDepositi = 0
            End If

            rrcd4!IdSede = Param_sede
            rrcd4!numerotransazione = x

            rrcd4!IdProgettoRendiconto = PD_ProgR
            rrcd4!IdSedeCompetenza = PD_SedeCom
            rrcd4!IdSedeAmm = PD_SedeAmm


            On Error Resume Next
            If F_UsaContatto(rrcd4!idconto) = True Then rrcd4!IdContatto = PD_Contatto
            If F_UsaBadge(rrcd4!idconto) = True Then
                rrcd4!IdContatto = 0
                rrcd4!badge = N_Badge
            End If


            On Error Resume Next
            rrcd4!Dvaluta = 0
            rrcd4!AValuta = 0

            If rrcd4!IdValuta = 1001 Then

                rrcd4!importodepositi = rrcd4!EuroDepositi
                rrcd4!ImportoPrelievi = rrcd4!europrelievi
            End If

            rrcd4!Dvaluta = rrcd4!importodepositi * 0
            rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
            On Error GoTo Errore_lgg

            rrcd4!DaRerendiconto = rrcd4!importodepositi * CambioD
            rrcd4!AvereRendiconto = rrcd4!ImportoPrelievi * CambioD
            rrcd4!IsoValuta = appIso3
            rrcd4!TassoCambio = 1 / CambioD
            rrcd4!Dividi = 1

            rrcd4.Update()
            '-----
        End If
        ' Closed only on the success path; the error path closes it in the handler.
        rrcd4.Close()

        ' Shows the transaction number again after every row has been saved.
        I_PD_Fondi.TRNumReg.Text = x

        ' Skipped on failure, because the handler resumes at Fine_lgg, past this call.
        Call P_AggiornaLoco(x, Param_sede)
Fine_lgg:
        Exit Sub
' A failing field write or Update is shown; the row being built is dropped and no further rows
' are written.
Errore_lgg:
        MsgBox(Err.Description)
        ' Rows already saved with Update stay in the table, so a failure partway leaves only part
        ' of the transaction under number x.
        If rrcd4.State = ObjectStateEnum.adStateOpen Then
            ' CancelUpdate runs only when a row is still pending, since there is nothing to cancel
            ' after an Update.
            If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Resume Fine_lgg
    End Sub

End Module
