' Saves a headquarters-to-headquarters transfer from the I_PD_Fondi form as a new Transfershq
' record, and provides sign-flipping helpers for two groups of form amounts. The save first
' negates the form's net and gross amounts, copies them with the PD_ values into the record, and
' writes it. It then builds the record id from the site and autonumber and negates the amounts
' again so the form shows its original figures. THqHqInvertiSegno must run in pairs, because each
' call flips the signs once more.
Partial Module I_PD_FondiContab

    Sub THqHqLSalva_THqToHq()

        ' A failing step stops the save, the pending record is discarded and the error is shown.
        On Error GoTo ErrSalva


        Dim TblRificaricassa As New ADODB.Recordset
        Dim Invertito As Boolean = False
        TblInput = "Select * from Transfershq "
        ' Cursor type 1 (keyset) and lock type 2 (pessimistic) give an updatable recordset, so
        ' AddNew and Update work.
        rrcd1.Open(TblInput, cn, 1, 2)


        'Aggiungo un record vuoto
        rrcd1.AddNew()


        'aggiorno i record
        rrcd1.Fields("IdSede1").Value = Identificasede.Id_SedeGlobale
        With rrcd1
            THqHqInvertiSegno()
            ' The flag tells the error handler whether the form amounts are currently negated and
            ' must be flipped back.
            Invertito = True
            .Fields("Iddate").Value = I_PD_Fondi.THqHqIdDate.Text 'cont aperto
            ' The gross amount takes the net value because Transfercharges is fixed at 0.
            .Fields("grossTransferred").Value = I_PD_Fondi.THqHqNetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.THqHqNetTransferred.Text
            .Fields("Grossbirr").Value = I_PD_Fondi.THqHqGrossbirr.Text
            If I_PD_Fondi.THqHqBankcharges.Text <> "" Then .Fields("Bankcharges").Value = I_PD_Fondi.THqHqBankcharges.Text
            ' When the box is unchecked, the stored bank charge is negated, so 15 becomes -15.
            If I_PD_Fondi.THqHqCheck3.CheckState = CheckState.Unchecked And I_PD_Fondi.THqHqBankcharges.Text <> "" Then
                .Fields("Bankcharges").Value = .Fields("Bankcharges").Value * -1
            End If
            .Fields("received").Value = I_PD_Fondi.THqHqreceived.Text
            ' The rate is rounded to six decimals, so 0.12345678 is stored as 0.123457.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.THqHqExchangeRate.Text), 6)
            If Not IsNt(I_PD_Fondi.THqHqNrTr.Text) Then
                .Fields("numerotransazione").Value = I_PD_Fondi.THqHqNrTr.Text
            End If

            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoBancaC
            .Fields("IDContoSpese").Value = PD_ContoSpeseC
            .Fields("Valuta").Value = PD_ValCr
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_ValCr
            .Fields("idsede").Value = PD_SedeCom
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0

            '--aggiornamenti Gennaio 2017
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdProgettoAdmin").Value = PD_Contatto
            .Fields("idorigine").Value = PD_SedeCom
            .Fields("IdDestinazione").Value = PD_SedeCom
            '-------------------------------------------------


        End With
        rrcd1.Update()

        ' IdAutonumber is read only after the first Update. For example, site 3 and autonumber 42
        ' give id 30000042, which the second Update saves.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        ' This second flip restores the signs the user entered.
        THqHqInvertiSegno()
        Invertito = False

        Close_rrcd()
        Exit Sub
ErrSalva:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        If Invertito Then THqHqInvertiSegno()
        ' CancelUpdate runs only while a record is still pending on an open recordset.
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
    End Sub
    Public Sub THqHqInvertiSegno()
        If Not IsNt(I_PD_Fondi.THqHqNetTransferred.Text) Then
            ' The value is negated and formatted to two decimals, so 1250 becomes -1250.00 in the
            ' form's number format.
            I_PD_Fondi.THqHqNetTransferred.Text = FormatNumber((CDbl(I_PD_Fondi.THqHqNetTransferred.Text) + 0) * -1, 2)
        End If
        If Not IsNt(I_PD_Fondi.THqHqGrossbirr.Text) Then
            I_PD_Fondi.THqHqGrossbirr.Text = FormatNumber((CDbl(I_PD_Fondi.THqHqGrossbirr.Text) + 0) * -1, 2)
        End If

        On Error Resume Next
        ' Received is recalculated as gross minus bank charges. If either field is empty, CDbl
        ' fails, Resume Next skips the assignment, and the old value stays.
        I_PD_Fondi.THqHqreceived.Text = FormatNumber(CDbl(I_PD_Fondi.THqHqGrossbirr.Text) - (CDbl(I_PD_Fondi.THqHqBankcharges.Text)), 2)
    End Sub

    ''' <summary>
    ''' This is the same sign flip and recalculation, applied to the TLHQ fields.
    ''' </summary>
    Public Sub TLHQInvertiSegno()
        If Not IsNt(I_PD_Fondi.TLHQNetTransferred.Text) Then
            I_PD_Fondi.TLHQNetTransferred.Text = FormatNumber((CDbl(I_PD_Fondi.TLHQNetTransferred.Text) + 0) * -1, 2)
        End If
        If Not IsNt(I_PD_Fondi.TLHQGrossbirr.Text) Then
            I_PD_Fondi.TLHQGrossbirr.Text = FormatNumber((CDbl(I_PD_Fondi.TLHQGrossbirr.Text) + 0) * -1, 2)
        End If
        On Error Resume Next
        I_PD_Fondi.TLHQReceived.Text = FormatNumber(CDbl(I_PD_Fondi.TLHQGrossbirr.Text) - (CDbl(I_PD_Fondi.TLHQBankcharges.Text)), 2)
    End Sub

End Module
