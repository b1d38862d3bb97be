' Writes the amounts entered on the I_PD form into a Transfershq row. It creates a new row when
' VariabiliComuni.Id_Transferhq is empty and edits that row otherwise. The shared recordset rrcd1
' is opened, filled, saved twice to build the composite id, then closed by Close_rrcd.
Partial Module I_PD_Contab
    Public Sub AVCSalvataggio_C()

        Dim rs As New ADODB.Recordset

        If IsNt(VariabiliComuni.Id_Transferhq) Then
            ' The id=0 query opens an empty set that supplies the table's columns for AddNew.
            TblInput = "Select * from Transfershq where id=0"
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Identificasede.Id_SedeGlobale
        Else
            TblInput = "Select * from Transfershq where id=" & VariabiliComuni.Id_Transferhq
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            rrcd1.MoveFirst()
        End If
        With rrcd1
            ' A field whose text fails to convert is skipped without any message, and the
            ' remaining fields are still written.
            On Error Resume Next
            .Fields("Iddate").Value = I_PD.ACVIddate.Text
            .Fields("grossTransferred").Value = CDbl(I_PD.AVCAmountInEuro.Text)
            .Fields("Transfercharges").Value = CDbl(I_PD.ACVBankcharges.Text)
            .Fields("NetTransferred").Value = CDbl(I_PD.ACVNettoCambiato.Text)
            .Fields("grossbirr").Value = I_PD.ACVGrossbirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = I_PD.ACVGrossbirr.Text
            ' The rate is gross birr per net amount exchanged, rounded to 6 places, so 5600 / 100
            ' gives 56.
            .Fields("ExchangeRate").Value = Math.Round(((CDbl(I_PD.ACVGrossbirr.Text) + 0) / (CDbl(I_PD.ACVNettoCambiato.Text) + 0)), 6)
            If Not IsNt(I_PD.ACVNumerotransazione_C.Text) Then
                .Fields("numerotransazione").Value = I_PD.ACVNumerotransazione_C.Text
            End If
            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoCp
            .Fields("IDContoSpese").Value = 0
            .Fields("Valuta").Value = 1001
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInEuro").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val
            .Fields("idsede").Value = PD_SedeCom
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            ' An empty admin site falls back to the commercial site, and the shared variable keeps
            ' that value afterwards.
            If IsNt(PD_SedeAmm) Then
                PD_SedeAmm = PD_SedeCom
            End If
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdProgettoAdmin").Value = 0
        End With
        On Error GoTo 0
        ' The first Update makes the database assign IdAutonumber, which the id below needs.
        rrcd1.Update()
        ' For IdSede1 3 and IdAutonumber 42 the id becomes 30000042.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        Close_rrcd()
    End Sub

End Module
