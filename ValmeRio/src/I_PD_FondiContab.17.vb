' Handles parts of the I_PD_Fondi form: flipping the sign of the IPR amounts, clearing the TONG
' fields and shared PD_ variables, and posting a TONG movement as a double-entry pair.
' TONG_LggPrToOngScarica reads the date, description and rate boxes together with module-level
' values (PD_Val, PD_ProgR, PD_SedeAmm, PD_ContoBanca, TONGImpCambiato,
' TONGParziale_TONGEuroCambiato). It takes one transaction number and appends two opposite rows
' under it to partitadoppia. TONG_Azzera zeroes several of those shared values, so calling it
' before posting would post with PD_Val and PD_ContoBanca at zero.
Partial Module I_PD_FondiContab

    ''' <summary>
    ''' Negates the net transferred and gross amounts in place, so a second call restores them; the
    ''' exchange rate is only reformatted, and Received is recomputed from the new gross.
    ''' </summary>
    Sub IPR_InvertiSegno()

        If IsNt(I_PD_Fondi.IPR_NetTransferred.Text) = False Then
            ' Adding 0 makes the text convert to a number under the current culture before
            ' negating; for example 150,00 becomes -150,00, shown with two decimals.
            I_PD_Fondi.IPR_NetTransferred.Text = FormatNumber(((I_PD_Fondi.IPR_NetTransferred.Text + 0) * (-1)), 2)
        End If

        If IsNt(I_PD_Fondi.IPR_Grossbirr.Text) = False Then
            I_PD_Fondi.IPR_Grossbirr.Text = FormatNumber(((I_PD_Fondi.IPR_Grossbirr.Text + 0) * (-1)), 2)
        End If

        If IsNt(I_PD_Fondi.IPR_ExcRate.Text) = False Then
            ' No sign change here: the rate keeps its sign and is only rounded to six decimal
            ' places.
            I_PD_Fondi.IPR_ExcRate.Text = FormatNumber(((I_PD_Fondi.IPR_ExcRate.Text + 0)), 6)
        End If

        ' From here any conversion failure, such as an empty Bankcharges box, is skipped and
        ' Received keeps its previous text; for example gross -150,00 and charges 5,00 give
        ' Received -155,00.
        On Error Resume Next
        I_PD_Fondi.IPR_Received.Text = FormatNumber(I_PD_Fondi.IPR_Grossbirr.Text - I_PD_Fondi.IPR_Bankcharges.Text, 2)
    End Sub


    ''' <summary>
    ''' Returns the TONG section to a blank state by clearing the shared posting variables and the
    ''' form fields, then disables TONGCommand1.
    ''' </summary>
    Sub TONG_Azzera()


        PD_Contatto = 0
        ' PD_ProgRDiv is reset to 10000001, the same project id that TONG_LggPrToOngScarica writes
        ' into idprogetto, not to 0.
        PD_ProgRDiv = 10000001
        PD_SedeAmmDiv = 0
        PD_SedeComDiv = 0
        PD_ContoBanca = 0
        PD_ContoBancaC = 0
        PD_ContoSpeseC = 0
        PD_ContoDiffC = 0
        PD_Val = 0
        PD_ValCr = 0

        N_Badge = ""

        I_PD_Fondi.TONGDcContatto.Text = ""
        I_PD_Fondi.TONGIddate.Text = ""
        ' Errors from the control assignments below are skipped, so one failing field does not
        ' stop the remaining fields from being cleared.
        On Error Resume Next
        I_PD_Fondi.TONGAmountInCurrency.Text = "0,00"
        I_PD_Fondi.TONGBankcharges.Text = "0,00"
        I_PD_Fondi.TONGCInforEuro.Text = FormatNumber(0, 2)
        I_PD_Fondi.TONGDcSpese.Text = "0,00"
        I_PD_Fondi.TONGDiffCCambiati.Text = FormatNumber(0, 2)
        I_PD_Fondi.TONGExcRate.Text = ""
        I_PD_Fondi.TONGExcRate_C.Text = ""
        I_PD_Fondi.TONGGrossBirr.Text = "0,00"
        I_PD_Fondi.TONGLifo.Text = "0,00"
        I_PD_Fondi.TONGNetTransferred.Text = "0,00"
        I_PD_Fondi.TONGNetTransferred.Text = "0,00"
        I_PD_Fondi.TONGNumTr_C.Text = ""
        I_PD_Fondi.TONGNumTr_D.Text = ""
        I_PD_Fondi.TONGNumTr_S.Text = ""
        I_PD_Fondi.TONGReceived.Text = "0,00"
        I_PD_Fondi.TONGBankcharges.Text = "0,00"
        I_PD_Fondi.TONGCommand1.Enabled = False

    End Sub

    ''' <summary>
    ''' Posts a TONG movement as two rows in partitadoppia that share one transaction number. The
    ''' first row goes on the account returned by F_ProgettiDebiti_V_Ong. The second row balances it
    ''' on PD_ContoBanca with the amounts on the opposite side.
    ''' </summary>
    Sub TONG_LggPrToOngScarica()

        Dim NumeroTransazione As Double
        Dim Ta As Decimal

        TONGC_bank = 0
        ' The seat of competence is looked up only for a project id above 10000001; otherwise
        ' PD_SedeCom keeps its current value.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If

        On Error GoTo Errore

        ' Both rate boxes are checked before a transaction number is taken, so leaving on a bad
        ' rate uses no number and opens no recordset.
        If IsNumeric(I_PD_Fondi.TONGExcRate.Text) = False Then
            Exit Sub
        End If


        If IsNumeric(I_PD_Fondi.TONGExcRate_C.Text) = False Then
            Exit Sub
        End If


        ' NumeroTransazione is filled by reference; it is written on both rows and shown to the
        ' user.
        Call AggiornaProgressivoPrimaNota(NumeroTransazione)
        I_PD_Fondi.TONGNumTr_S.Text = NumeroTransazione

        MsgBox(S_InfoRcdNr() & NumeroTransazione)

        ' The filter on idtransazione = 0 serves only to open a keyset, pessimistically locked
        ' recordset on partitadoppia into which the two rows are added.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text

        rrcd4.Fields("Description").Value = I_PD_Fondi.TONGDescription.Text

        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ProgettiDebiti_V_Ong()

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0

        ' Currency amounts are set only for a currency id above 1001. For 1001 they are copied
        ' from the euro columns further down, and below 1001 they stay zero.
        If PD_Val > 1001 Then

            rrcd4.Fields("importodepositi").Value = TONGImpCambiato
            rrcd4.Fields("importoprelievi").Value = 0
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = TONGParziale_TONGEuroCambiato
        rrcd4.Fields("europrelievi").Value = 0


        ' The four checks move a negative amount to the opposite column as a positive one; for
        ' example TONGImpCambiato = -200 gives importodepositi 0 and importoprelievi 200, and the
        ' following check then finds nothing negative.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

        ' When IsNt holds for PD_SedeAmm, the administrative seat defaults to the seat of
        ' competence, and the shared variable keeps that value afterwards.
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        On Error GoTo Errore
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        ' DValuta and AValuta always end up zero because of the multiplication by 0.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The rate comes from the row's currency, report date and project. Report amounts are the
        ' currency amounts times Ta, while TassoCambio stores the inverse; for example Ta = 0.5
        ' gives TassoCambio 2. A zero Ta makes the division raise an error and jumps to Errore.
        Ta = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Ta
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Ta
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Ta
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' scrive la riga bilanciato

        rrcd4.AddNew()
        ' The balancing row repeats the first row's header fields; only idconto and the sides of
        ' the amounts differ.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TONGDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_Val > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = TONGImpCambiato
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        ' This overrides the branch above, so the currency amount, when set, sits only in
        ' importoprelievi. The euro amount goes to europrelievi, mirroring the first row's
        ' eurodepositi.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = TONGParziale_TONGEuroCambiato
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        ' A negative euro amount here ends up as a positive eurodepositi, while the first row
        ' moved it to europrelievi, so the two rows stay on opposite sides.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

        If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' The Ta computed for the first row is reused; currency, date and project are the same on
        ' both rows.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Ta
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Ta
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Ta
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        rrcd4.Close()

        I_PD_Fondi.TONGNumTr_S.Text = NumeroTransazione
        ' P_AggiornaLoco runs only after both rows are stored and the recordset is closed,
        ' receiving the same number and seat written on the rows.
        Call CreaViewes_14.P_AggiornaLoco(NumeroTransazione, Id_SedeGlobale)
' Both the normal path and the error path end here. With errors ignored, CancelUpdate discards a
' row left pending by an error, and any error from closing an already closed recordset is skipped.
Uscita:
        On Error Resume Next
        rrcd4.CancelUpdate()
        rrcd4.Close()
        Exit Sub

' Shows the error text, then resumes at Uscita to release the recordset.
Errore:
        MsgBox(Err.Description)
        Resume Uscita

    End Sub


End Module
