' Saves a local cash-in transfer from the I_PD_Fondi form's IDL fields into Transfershq, updating
' the row for the transaction number and current site or adding one, then building its id from the
' site and autonumber.
Partial Module I_PD_FondiContab
    Public Sub IDLSalvataggioIncassoInLoco()

        sql = "Select * from Transfershq "
        ' The number is formatted with the invariant culture so the SQL gets a dot decimal
        ' separator; non-numeric text makes CDbl throw before the query runs.
        sql = sql & vbCrLf & "where numerotransazione =" & CDbl(I_PD_Fondi.IDLNumTr.Text).ToString(Globalization.CultureInfo.InvariantCulture)
        sql = sql & vbCrLf & " and idsede1 = " & Id_SedeGlobale
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        ' No matching row means a new record; otherwise the existing row is overwritten.
        If rrcd1.EOF = True Then rrcd1.AddNew()
        With rrcd1
            .Fields("Iddate").Value = I_PD_Fondi.IDLIddate.Text
            ' Charges are fixed at zero, so gross and net both take the same value.
            .Fields("grossTransferred").Value = I_PD_Fondi.IDLNetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.IDLNetTransferred.Text

            .Fields("grossbirr").Value = I_PD_Fondi.IDLGrossBirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = I_PD_Fondi.IDLGrossBirr.Text
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.IDLExchRate.Text), 6)
            If IsNt(I_PD_Fondi.IDLNumTr.Text) = False Then .Fields("numerotransazione").Value = I_PD_Fondi.IDLNumTr.Text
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
        ' The first Update fills IdAutonumber; for example, site 3 with autonumber 42 gives 3 *
        ' 10000000 + 42 = 30000042.
        rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        Finally
            ' If an error left an edit pending, it is discarded before the recordset is closed.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            Close_rrcd()
        End Try
    End Sub
End Module
