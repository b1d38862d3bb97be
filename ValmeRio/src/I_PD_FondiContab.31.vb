' Adds one row to Transfershq from the FHQ fields of the I_PD_Fondi form, storing the entered
' amounts as negatives, then fills ID for every row whose id is still null. The shared recordset
' rrcd1 is opened on cn, given a new row, filled, saved and closed through Close_rrcd before the
' ID update runs.
Imports ADODB

Partial Module I_PD_FondiContab

    Public Sub Fhq_SalvaTrHq()

        ' A failing Open or Update is shown and nothing is saved. Inside the With block a failing
        ' statement is skipped and the record is still saved, with that field left unset.
        On Error GoTo Errore

 TblInput = "Select * from Transfershq "

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset,
    LockTypeEnum.adLockPessimistic)
        rrcd1.AddNew()

        rrcd1("IdSede1").Value = Id_SedeGlobale


        Dim Importo As Decimal

        With rrcd1


            On Error Resume Next
            .Fields!Iddate.Value = I_PD_Fondi.FhqIddate.Text

            ' Gross is taken from the net field and negated, so an entered 250 is stored as -250
            ' in both grossTransferred and NetTransferred.
            Importo = CDec(I_PD_Fondi.FhqNetTransferred.Text + 0)
            Importo = Importo * -1
            .Fields!grossTransferred.Value = Importo

            .Fields!Transfercharges.Value = 0


            Importo = CDec(I_PD_Fondi.FhqNetTransferred.Text + 0)
            Importo = Importo * -1
            .Fields!NetTransferred.Value = Importo

            ' If the next conversion fails and is skipped, Grossbirr and Received get 0 instead of
            ' the net amount left in Importo.
            Importo = 0
            Importo = CDec(I_PD_Fondi.FhqGrossbirr.Text + 0)
            Importo = Importo * -1
            .Fields!Grossbirr.Value = Importo

            .Fields!Bankcharges.Value = 0
            .Fields!Received.Value = Importo

            ' Rounded to six decimals, so 1.23456789 becomes 1.234568.
            .Fields!ExchangeRate.Value = Math.Round(CDbl(I_PD_Fondi.FhqExchangeRate.Text), 6)

            If IsNt(I_PD_Fondi.FhqNrTr.Text) = False Then .Fields!numerotransazione.Value = I_PD_Fondi.FhqNrTr.Text

            .Fields!idprogetto.Value = PD_ProgR


            .Fields!IDContoBanca.Value = PD_ContoBanca
.Fields!IDContoSpese.Value = 0
            .Fields!IDContoDC.Value = 0
            .Fields!DCambio.Value = 0
            .Fields!NumeroTransazioneDC.Value = 0
            .Fields!Valuta.Value = PD_Val
            .Fields!ExchangeRateAltraValuta.Value = 1
            .Fields!AmountInCurrency.Value = 0
    .Fields!TransferChargesAV.Value = 0
            .Fields!ValutaCaricata.Value = PD_Val
            .Fields!idsede.Value = PD_SedeCom
            .Fields!idgruppo1.Value = 0
            .Fields!idgruppo2.Value = Conto_Collegato(PD_ContoBanca)
            .Fields!idgruppo3.Value = Conto_Collegato(PD_ContoAppoggio)
            ' The default is written back to PD_SedeAmm, so it persists after this call.
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
            .Fields!IdSedeAmm.Value = PD_SedeAmm
            .Fields!idorigine.Value = PD_SedeAmm
            .Fields!IdDestinazione.Value = PD_SedeAmm
            .Fields!IdProgettoAdmin.Value = 0

        End With


        On Error GoTo Errore
        rrcd1.Update()

        Close_rrcd()
        ' Runs after Update so the new row is in the table; with idsede1 3 and IdAutonumber 42, ID
        ' becomes 30000042.
        cn.Execute("Update Transfershq set ID = idsede1 * 10000000  + IdAutonumber  where id is null")
        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' Cancels the pending new row before closing, so nothing partial is saved.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
    End Sub


End Module
