' Saves accounting records through ADODB recordsets on the shared connection cn. Values come from
' the I_PD_Fondi and I_PD forms and from module-level variables such as PD_SedeCom, PD_SedeAmm,
' PD_Val and PD_ProgR. F_AVCSalvataggio_C inserts or updates one Transfershq row, then derives its
' id from the saved autonumber, so the row is written twice. RARegistra_arrotondamento appends a
' rounding entry to rrcd4, which the caller must already have open. The entry is booked to the
' account configured in tabellacontiutili row 17.
Imports ADODB

Partial Module I_PD_Contab
    Public Sub F_AVCSalvataggio_C()

        Dim Rs As New ADODB.Recordset
        ' transazione su Conto bancario di cassa provinciale
        If IsNothing.IsNt(Id_Transferhq) Then
            TblInput = "Select * from Transfershq where id=0"
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
        Else
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If

        With rrcd1
            ' Errors are ignored until the On Error GoTo 0 below. A field whose text fails to
            ' convert or assign is left as it was, and the save still goes ahead.
            On Error Resume Next
            .Fields("Iddate").Value = I_PD_Fondi.ACVIddate.Text
            .Fields("grossTransferred").Value = CDbl(I_PD_Fondi.AVCAmountInEuro.Text)
            .Fields("Transfercharges").Value = CDbl(I_PD_Fondi.ACVBankcharges.Text)
            .Fields("NetTransferred").Value = CDbl(I_PD_Fondi.ACVNettoCambiato.Text)
            .Fields("grossbirr").Value = I_PD_Fondi.ACVGrossbirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = I_PD_Fondi.ACVGrossbirr.Text
            ' The rate is gross received per unit of net exchanged, rounded to 6 decimals; for
            ' example, 5500 received for 100 net gives 55.
            .Fields("ExchangeRate").Value = Math.Round((CDbl(I_PD_Fondi.ACVGrossbirr.Text) + 0) / (CDbl(I_PD_Fondi.ACVNettoCambiato.Text) + 0), 6)
            If Not IsNothing.IsNt(I_PD_Fondi.ACVNumerotransazione_C.Text) Then .Fields("numerotransazione").Value = I_PD_Fondi.ACVNumerotransazione_C.Text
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
            ' Falls back to the competence site and also overwrites the shared PD_SedeAmm for
            ' later code.
            If IsNothing.IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdProgettoAdmin").Value = 0
        End With
        On Error GoTo 0
        rrcd1.Update()
        ' The autonumber exists only after the first Update, so the composite id is set afterwards
        ' and saved by a second Update; for example, IdSede1 3 and IdAutonumber 42 give 30000042.
        rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        Close_rrcd()

    End Sub
    Public Sub RARegistra_arrotondamento(ByRef V_Arrotondamento As Decimal, ByRef iii As Double)
        Dim APPO As Double
        Dim IdConto As Integer
        ' Nothing is posted when the rounding amount passes IsNothing.IsNt.
        If IsNothing.IsNt(V_Arrotondamento) Then Exit Sub
        rrcd22.Open("select * from tabellacontiutili where id = 17", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A missing row or a null idconto means no rounding account is configured, so the user is
        ' warned and no entry is written.
        If Not rrcd22.EOF AndAlso Not IsDBNull(rrcd22.Fields("idconto").Value) Then
            IdConto = rrcd22.Fields("idconto").Value
            rrcd22.Close()
        Else
            rrcd22.Close()
            MsgBox(S_WarnMancaArr(), MsgBoxStyle.Critical)
            Exit Sub
        End If

        If IsNothing.IsNt(IdConto) Then
            MsgBox(S_WarnMancaArr(), MsgBoxStyle.Critical)
            Exit Sub
        End If

        With rrcd4

            ' rrcd4 is not opened here, so the caller must have it open and updatable; it is left
            ' open after Update.
            .AddNew()

            .Fields("idsedeamm").Value = PD_SedeAmm
            .Fields("idsedecompetenza").Value = PD_SedeCom
            .Fields("idprogetto").Value = 10000001
            .Fields("dataTransazione").Value = I_PD.RADataPercipienti.Text     ' deve essere il PRIMO gg. del mese
            .Fields("Description").Value = "Arrotondamento " & I_PD.RADataReport.Text
            .Fields("Ref_Nr").Value = ""
            If Not IsDBNull(I_PD.RANrPr.Text) Then .Fields("NrPr").Value = I_PD.RANrPr.Text
            .Fields("idconto").Value = IdConto
            APPO = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IdGruppo").Value = APPO
            .Fields("idContatto").Value = 0
            .Fields("DataReport").Value = I_PD.RADataReport.Text
            .Fields("importodepositi").Value = V_Arrotondamento
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = V_Arrotondamento
            .Fields("europrelievi").Value = 0

            ' A negative amount is moved to the opposite column as a positive value; for example,
            ' -0.03 ends as eurodepositi 0 and europrelievi 0.03. Withdrawals are checked before
            ' deposits, so a value flipped out of deposits is not flipped back.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            .Fields("IdValuta").Value = PD_Val
            .Fields("idsede").Value = Id_SedeGlobale
            ' iii is stored as the transaction number, and neither ByRef argument is changed by
            ' this method.
            .Fields("numerotransazione").Value = iii
            .Fields("idprogettorendiconto").Value = PD_ProgR
            ' Errors from the following assignments are ignored, so columns missing from rrcd4 are
            ' skipped without stopping the insert.
            On Error Resume Next
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' For currency 1001, the local amounts mirror the euro columns after sign
            ' normalisation.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Definito").Value = 0
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("ReportLocked").Value = 0
            .Fields("EtsLocked").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            On Error GoTo 0
            .Update()

        End With
    End Sub



End Module
