' Saves a funds transfer from the I_PD_Fondi form into Transfershq, either updating the row whose
' numerotransazione matches or adding a new one. The row is saved twice, because its id is built
' from the IdAutonumber value assigned on the first save.
Partial Module I_PD_FondiContab
    Public Sub IDSalvataggioIncassoDonor()
        If PD_Val = 1001 Then Exit Sub
        TblInput = "Select * from Transfershq where numerotransazione =" & CStr(CLng(I_PD_Fondi.IDNumTr.Text))
        ' Opens a keyset cursor with pessimistic locking (ADO constants 1 and 2), so the row can
        ' be edited and saved.
        rrcd1.Open(TblInput, cn, 1, 2)
        Try

        ' With no matching row, a new one is added; otherwise the existing row is overwritten.
        If rrcd1.EOF Then rrcd1.AddNew()

        With rrcd1
            .Fields("Iddate").Value = I_PD_Fondi.IDIddate.Text
            ' Transfer charges are zero, so gross and net both take the net amount.
            .Fields("grossTransferred").Value = I_PD_Fondi.IdNetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.IdNetTransferred.Text
            .Fields("grossbirr").Value = I_PD_Fondi.IDGrossBirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = I_PD_Fondi.IDGrossBirr.Text
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.IdExchRate.Text), 6)
            If Not IsNt(I_PD_Fondi.IDNumTr.Text) Then .Fields("numerotransazione").Value = I_PD_Fondi.IDNumTr.Text
            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = F_ContoInvii()
            .Fields("IDContoSpese").Value = 0
            .Fields("Valuta").Value = 0
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val

            .Fields("idsede").Value = PD_SedeCom

            .Fields("IdSede1").Value = Id_SedeGlobale
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("idorigine").Value = PD_SedeAmm
            .Fields("IdDestinazione").Value = PD_SedeAmm

        End With

        rrcd1.Update()

        ' Reads IdAutonumber from the saved row: for example, IdSede1 3 and autonumber 45 give id
        ' 30000045.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()

        Finally
            ' Cancels any edit still pending, for example after an error part way through, so the
            ' recordset can close.
            If rrcd1.EditMode <> 0 Then rrcd1.CancelUpdate()
            Close_rrcd()
        End Try

    End Sub
End Module
