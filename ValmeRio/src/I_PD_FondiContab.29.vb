''' <summary>
''' Each procedure adds one row to the Transfershq table through the shared recordset rrcd1 and
''' connection Cn. The values come from text boxes on the I_PD_Fondi form and from the PD_
''' variables. Salva_Carica writes the loading side from the variables ending in C or Div, and
''' TCOMSalva_Scarica writes the unloading side from the base variables. Both follow the same steps:
''' open rrcd1, add a row, fill its fields with errors suppressed, save, close with Close_rrcd, then
''' give an ID to every row that still has none.
''' </summary>
Module I_PD_FondiContab
    Public Sub Salva_Carica()

        TblInput = "Select * from Transfershq "
        rrcd1.Open(TblInput, Cn, 1, 2)
        rrcd1.AddNew()
        rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
        With rrcd1
            ' Because errors are skipped, a field whose assignment fails, for example CDbl on text
            ' that is not numeric, is left unset while the row is still saved.
            On Error Resume Next
            .Fields("Iddate").Value = I_PD_Fondi.TCOMIddate.Text

            ' The gross amount is read from the NetTransferred box and the net amount from the
            ' Changed box, and transfer charges are fixed at zero.
            .Fields("grossTransferred").Value = CDbl(I_PD_Fondi.TCOMNetTransferred.Text) + 0
            .Fields("Transfercharges").Value = 0

            .Fields("NetTransferred").Value = CDbl(I_PD_Fondi.TCOMChanged.Text) + 0
            .Fields("Grossbirr").Value = I_PD_Fondi.TCOMGrossbirr.Text
            .Fields("Bankcharges").Value = I_PD_Fondi.TCOMBankcharges.Text

            .Fields("Received").Value = I_PD_Fondi.TCOMReceived.Text
            ' The rate is rounded to six decimals, so 0.12345678 is stored as 0.123457.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.TCOMExcRate_C.Text), 6)

            ' The transaction number is written only when IsNt returns False for the box text.
            If Not IsNt(I_PD_Fondi.TCOMNumTr_C.Text) Then
                .Fields("numerotransazione").Value = I_PD_Fondi.TCOMNumTr_C.Text
            End If
            .Fields("idprogetto").Value = PD_ProgRDiv
            .Fields("IDContoBanca").Value = PD_ContoBancaC


            .Fields("IDContoSpese").Value = PD_ContoSpeseC
            .Fields("IDContoDC").Value = PD_ContoDiffC
            .Fields("DCambio").Value = I_PD_Fondi.TCOMDifCChanged.Text

            .Fields("NumeroTransazioneDC").Value = I_PD_Fondi.TCOMNumTrGc_Dc.Text
            .Fields("Valuta").Value = PD_ValCr

            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0


            .Fields("ValutaCaricata").Value = PD_ValCr
            .Fields("idsede").Value = PD_SedeComDiv

            .Fields("idgruppo1").Value = Conto_Collegato(PD_ContoSpeseC)
            .Fields("idgruppo2").Value = Conto_Collegato(PD_ContoBancaC)
            .Fields("idgruppo3").Value = Conto_Collegato(TCOMC_ContoTransfers_C)
            ' When IsNt holds for PD_SedeAmmDiv, the variable itself is overwritten with
            ' PD_SedeComDiv, so the change outlasts this call.
            If IsNt(PD_SedeAmmDiv) Then PD_SedeAmmDiv = PD_SedeComDiv

            .Fields("IdSedeAmm").Value = PD_SedeAmmDiv
            .Fields("idorigine").Value = PD_SedeAmm
            .Fields("IdDestinazione").Value = PD_SedeAmmDiv
            .Fields("IdProgettoAdmin").Value = 0

        End With
        ' Error trapping is restored before Update, so a failed save raises instead of being
        ' skipped.
        On Error GoTo 0
        rrcd1.Update()
        Call Close_rrcd()
        ' The ID is idsede1 * 10000000 + IdAutonumber: site 3 with autonumber 42 gives 30000042.
        ' Every row whose ID is null gets one, not only the new row.
        Cn.Execute("Update Transfershq set ID = idsede1 * 10000000  + IdAutonumber  where id is null")
    End Sub
    Public Sub TCOMSalva_Scarica()

        TblInput = "Select * from Transfershq "
        rrcd1.Open(TblInput, Cn, 1, 2)
        rrcd1.AddNew()
        With rrcd1
            On Error Resume Next
            .Fields("Iddate").Value = I_PD_Fondi.TCOMIddate.Text

            ' On the unloading side, gross and net both come from NetTransferred, while Grossbirr
            ' and Received come from AmountInCurrency.
            .Fields("grossTransferred").Value = I_PD_Fondi.TCOMNetTransferred.Text
            .Fields("Transfercharges").Value = 0

            .Fields("NetTransferred").Value = I_PD_Fondi.TCOMNetTransferred.Text
            .Fields("Grossbirr").Value = I_PD_Fondi.TCOMAmountInCurrency.Text
            .Fields("Bankcharges").Value = 0

            .Fields("Received").Value = I_PD_Fondi.TCOMAmountInCurrency.Text
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.TCOMExchangeRate.Text), 6)

            If Not IsNt(I_PD_Fondi.TCOMNumTr_S.Text) Then

                .Fields("numerotransazione").Value = I_PD_Fondi.TCOMNumTr_S.Text
            End If
            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoBanca
            .Fields("IDContoSpese").Value = PD_ContoSpese
            .Fields("Valuta").Value = PD_Val

            .Fields("ExchangeRateAltraValuta").Value = I_PD_Fondi.TCOMExchangeRate.Text
            .Fields("AmountInCurrency").Value = I_PD_Fondi.TCOMAmountInCurrency.Text

            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val
            .Fields("idsede").Value = PD_SedeCom
            .Fields("IdSede1").Value = Id_SedeGlobale

            ' PD_SedeAmm falls back to PD_SedeCom in the same lasting way.
            If IsNt(PD_SedeAmm) Then
                PD_SedeAmm = PD_SedeCom
            End If
            .Fields("IdSedeAmm").Value = PD_SedeAmm

            .Fields("idgruppo1").Value = Conto_Collegato(PD_ContoSpese)

            .Fields("idgruppo2").Value = Conto_Collegato(PD_ContoBanca)
            .Fields("idgruppo3").Value = Conto_Collegato(TCOMC_ContoTransfers)
            .Fields("IdProgettoAdmin").Value = 0

            .Fields("idorigine").Value = PD_SedeAmm
            .Fields("IdDestinazione").Value = PD_SedeAmm
        End With
        On Error GoTo 0
        Cn_rcd1Update(rrcd1)
        Call Close_rrcd()
        ' The site factor here is Id_SedeGlobale, the value written to IdSede1 above, added to the
        ' SQL text as a literal.
        Cn.Execute("Update Transfershq set ID = " & Id_SedeGlobale * 10000000 & " + IdAutonumber  where id is null")
    End Sub
End Module
