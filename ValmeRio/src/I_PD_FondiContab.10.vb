' Records a received funds transfer and its exchange-difference entries through ADO recordsets on
' the shared connection cn, reading amounts and dates from the I_PD_Fondi form. FRL_Lgg_DiffCambio
' writes two partitadoppia rows under one prima nota number and keeps that number in FRLNumTrDC.
' FRLSalvaTrasfRicevuti then adds a Transfershq row and stores FRLNumTrDC as NumeroTransazioneDC,
' so the two are linked only when the difference method runs first. Both depend on module state
' (PD_ProgR, PD_Val, PD_SedeCom, PD_SedeAmm, PD_ContoDiffC, Id_SedeGlobale) being set beforehand.
Partial Module I_PD_FondiContab
    ''' <summary>
    ''' Appends one Transfershq row built from the form and the PD_ module values, then rewrites its
    ''' id from the site and autonumber.
    ''' </summary>
    Public Sub FRLSalvaTrasfRicevuti()


        ' Under Resume Next a failing step, such as CDbl on an empty or non-numeric box, skips
        ' only that assignment and the row is still saved with whatever else succeeded.
        On Error Resume Next
        TblInput = "Select * from Transfershq WHERE Id =0"
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()
        rrcd1("IdSede1").Value = Id_SedeGlobale
        With rrcd1
            .Fields("Iddate").Value = I_PD_Fondi.FRLIddate.Text
            ' Gross is taken straight from the net-transferred box and transfer charges are fixed
            ' at 0, so gross and net differ only by the exchange difference below.
            .Fields("grossTransferred").Value = CDbl(I_PD_Fondi.FRLNetTransferred.Text) + 0
            .Fields("Transfercharges").Value = 0
            ' Net is the transferred amount minus the exchange difference. For example, 1000 - 25
            ' = 975. An empty difference box counts as 0.
            .Fields("NetTransferred").Value = CDbl(I_PD_Fondi.FRLNetTransferred.Text) + 0 - If(IsNt(I_PD_Fondi.FRLDiffCambioCambiati.Text), 0.0, CDbl(I_PD_Fondi.FRLDiffCambioCambiati.Text) + 0)
            .Fields("Grossbirr").Value = I_PD_Fondi.FRLgrossbirr.Text
            .Fields("Bankcharges").Value = I_PD_Fondi.FRLBankcharges.Text
            .Fields("Received").Value = I_PD_Fondi.FRLreceived.Text
            ' The rate is kept to six decimals, for example 55.1234567 becomes 55.123457.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.FRLExchangeRate.Text), 6)
            ' An empty transaction number box leaves the field at its database default instead of
            ' writing an empty string.
            If IsNt(I_PD_Fondi.FRLNumTr.Text) = False Then
                .Fields("numerotransazione").Value = I_PD_Fondi.FRLNumTr.Text
            End If

            'AddNew Fields

            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoBanca
            .Fields("IDContoSpese").Value = PD_ContoSpese
            .Fields("Valuta").Value = PD_Val
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0

            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val
            .Fields("idsede").Value = PD_SedeCom
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0

            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("idorigine").Value = PD_SedeCom
            .Fields("IdDestinazione").Value = PD_SedeCom

            .Fields("IdProgettoAdmin").Value = PD_Contatto

            .Fields("IDContoDC").Value = 0
            .Fields("DCambio").Value = 0

            .Fields("NumeroTransazioneDC").Value = 0

            ' Takes the prima nota number that FRL_Lgg_DiffCambio stored in FRLNumTrDC, replacing
            ' the 0 written just above.
            .Fields("NumeroTransazioneDC").Value = FRLNumTrDC

            ' With no exchange difference, IDContoDC and DCambio stay at the 0 set earlier;
            ' otherwise they point to the difference account and amount.
            If IsNt(I_PD_Fondi.FRLDiffCambioCambiati.Text) = False Then
                'Database Diff Cambio
                .Fields("IDContoDC").Value = PD_ContoDiffC
                .Fields("DCambio").Value = I_PD_Fondi.FRLDiffCambioCambiati.Text

            End If

        End With
        rrcd1.Update()

        ' IdAutonumber is read after the first Update has saved the row, then combined with the
        ' site into the id, e.g. site 3 and autonumber 42 give 30000042; the second Update stores
        ' it.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Writes the two opposite entries for the exchange difference under one new prima nota number,
    ''' then hands that number to P_AggiornaLoco.
    ''' </summary>
    Public Sub FRL_Lgg_DiffCambio()


        Dim rp As New ADODB.Recordset
        Dim TassoRend As Decimal





        On Error GoTo Errore_Handler

        Dim Progr As Double
        ' Progr is passed to AggiornaProgressivoPrimaNota, then shown to the user, kept in
        ' FRLNumTrDC and written as numerotransazione on both rows.
        AggiornaProgressivoPrimaNota(Progr)
        MsgBox(S_InfoRcdNrDC & Progr)
        FRLNumTrDC = Progr
        ' The recordset is opened only to append rows; both entries are added through it.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' First entry: the transfers account, with the difference on the withdrawal side.
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FRLIddate.Text

        rrcd4.Fields("Description").Value = "Differenze cambio"
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = F_ContoTransfers()


        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idcontatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = If(IsNt(I_PD_Fondi.FRLDiffCambioCambiati.Text), 0.0, CDbl(I_PD_Fondi.FRLDiffCambioCambiati.Text) + 0)
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' A negative amount is moved to the opposite column as a positive one, e.g. europrelievi
        ' -25 becomes eurodepositi 25 and europrelievi 0, so each column holds only non-negative
        ' values.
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


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True

        rrcd4.Fields("Correzione").Value = 0


        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0


        rrcd4.Fields("idsede").Value = Id_SedeGlobale


        rrcd4.Fields("numerotransazione").Value = Progr

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        ' Report projects above 10000001 take the project's own site; lower ids fall back to
        ' PD_SedeCom.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        ' An empty PD_SedeAmm is replaced in the module variable itself, so later code sees
        ' PD_SedeCom as well.
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        ' Resume Next covers the currency and rate lookups, so a failure here leaves the fields at
        ' the 0 just written.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        TassoRend = F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        'Moneta valuta e moneta di Rendiconto
        If IsNt(TassoRend) = True Then TassoRend = 1

        Dim IsoValuta As String = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        ' Report-currency amounts are the importo columns times TassoRend; with both importo
        ' columns at 0 these come out 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoRend
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoRend


        rrcd4.Fields("IsoValuta").Value = IsoValuta
        ' The stored rate is the inverse, e.g. TassoRend 0.02 gives 50; a zero rate raises an
        ' error that Resume Next skips, leaving the field unset.
        rrcd4.Fields("TassoCambio").Value = 1 / TassoRend
        rrcd4.Fields("Dividi").Value = 1

        On Error GoTo Errore_Handler
        rrcd4.Update()
        ' Second entry: the difference account with the same amount on the deposit side, so the
        ' pair balances under the same Progr.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FRLIddate.Text

        rrcd4.Fields("Description").Value = "Differenze cambio"
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = PD_ContoDiffC

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idcontatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val


        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' Amount and sign handling match the first row, but with the columns swapped.
        rrcd4.Fields("eurodepositi").Value = If(IsNt(I_PD_Fondi.FRLDiffCambioCambiati.Text), 0.0, CDbl(I_PD_Fondi.FRLDiffCambioCambiati.Text) + 0)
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


        rrcd4.Fields("numerotransazione").Value = Progr

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        ' TassoRend and IsoValuta are reused from the first row's lookup rather than fetched
        ' again.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoRend
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoRend


        rrcd4.Fields("IsoValuta").Value = IsoValuta
        rrcd4.Fields("TassoCambio").Value = 1 / TassoRend
        rrcd4.Fields("Dividi").Value = 1
        On Error GoTo Errore_Handler
        rrcd4.Update()

' Reached by falling through after the second Update; only this path calls P_AggiornaLoco.
Uscita:
        On Error Resume Next

        rrcd4.Close()
        P_AggiornaLoco(Progr, Id_SedeGlobale)
        Exit Sub
' If an error occurs after the first Update, that row stays saved while Annulla cancels only the
' pending one.
Errore_Handler:
        MsgBox(Err.Description)
        Resume Annulla
Annulla:
        On Error Resume Next
        rrcd4.CancelUpdate()
        rrcd4.Close()
    End Sub
End Module
