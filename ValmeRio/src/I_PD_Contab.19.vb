' Saves a pay-envelope posting from the I_PD form fields, writing up to four kinds of rows through
' ADODB recordsets on the shared connection cn. It writes the BusteTesta header first, then stamps
' an envelope id onto that header and reuses the id on the rows that follow. Next it always
' appends one BusteDettaglio detail row. It appends a busteTestaPagamento row for the Acconti
' amount when both the payment number and Acconti are filled, and another for the Advance amount
' when Advance is filled.
Partial Module I_PD_Contab
    ''' <summary>
    ''' Because Id_Busta is read back only after the header is saved, the header must be written
    ''' before any of the detail or payment rows.
    ''' </summary>
    Private Sub BPLAggiornaTabelleBuste()
        ' With no transaction number there is no key for the header, so nothing at all is written.
        If IsNothing.IsNt(I_PD.BPLNumeroTransazione.Text) Then Return
        ' Val keeps the leading numeric part before CLng converts it, so "123abc" is queried as
        ' 123. The lookup is scoped to the current local site.
        TblInput = "Select * from BusteTesta where numerotransazione=" & CLng(Val(I_PD.BPLNumeroTransazione.Text)) &
            " And idsedelocale = " & Id_SedeGlobale
        With rrcd4
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' This stays in force for the rest of the procedure, so any failing field assignment
            ' below is skipped and execution goes on to the next line.
            On Error Resume Next
            ' If no header exists yet, a row is added; otherwise the existing header is updated in
            ' place, so saving the same transaction again rewrites it instead of duplicating it.
            If .EOF Then
                .AddNew()
            End If
            ' Amount fields start at zero so that a value the branches below do not set is never
            ' left empty.
            .Fields("Acconti").Value = 0
            .Fields("AltreTrattenute").Value = 0
            .Fields("ConguaglioIrpef").Value = 0
            .Fields("databusta").Value = I_PD.BPLDatabusta.Text
            If IsDate(I_PD.BPLDataReport.Text) Then
                .Fields("DataReport").Value = I_PD.BPLDataReport.Text
            End If
            .Fields("Debito_Credito").Value = I_PD.BPLCombo1.Text
            .Fields("Debito_CreditoConguaglio").Value = "Debito"
            .Fields("DetrazioneIrpef").Value = 0
            .Fields("idContatto").Value = I_PD_Variabili.PD_Contatto
            .Fields("Donazione").Value = 0
            .Fields("idprogetto").Value = I_PD_Variabili.PD_ProgR
            .Fields("idsede").Value = I_PD_Variabili.PD_SedeCom
            .Fields("idsedelocale").Value = Id_SedeGlobale
            .Fields("IdValuta").Value = I_PD_Variabili.PD_Val
            .Fields("InailDatore").Value = 0
            .Fields("InailDipendente").Value = 0
            .Fields("InpsDatore").Value = 0
            .Fields("InpsDipendente").Value = 0
            .Fields("AddRegionale").Value = 0
            .Fields("AddComunale").Value = 0
            .Fields("IrpefLorda").Value = 0
            .Fields("IrpefNetta").Value = 0
            ' When personalisation is off, the IRPEF figures come from the form. When it is on,
            ' the withholding fields stay zero and the ten Oneri/OneriOng values are copied from
            ' the form instead.
            If Not I_PD_Variabili.BPLC_Personalizza Then
                .Fields("IrpefLorda").Value = I_PD.BPLIrpefLorda.Text
                .Fields("IrpefNetta").Value = I_PD.BPLIrpefLorda.Text
            Else
                .Fields("IrpefLorda").Value = 0
                .Fields("InailDipendente").Value = 0
                .Fields("InpsDipendente").Value = 0
                .Fields("AddRegionale").Value = 0
                .Fields("AddComunale").Value = 0
                .Fields("IrpefNetta").Value = 0
                ' These zeros are the fallback: if a form value below cannot be stored, the error
                ' is skipped and the zero remains.
                .Fields("Oneri0").Value = 0
                .Fields("Oneri1").Value = 0
                .Fields("Oneri2").Value = 0
                .Fields("Oneri3").Value = 0
                .Fields("Oneri4").Value = 0
                .Fields("OneriOng0").Value = 0
                .Fields("OneriOng1").Value = 0
                .Fields("OneriOng2").Value = 0
                .Fields("OneriOng3").Value = 0
                .Fields("OneriOng4").Value = 0
                .Fields("Oneri0").Value = I_PD.BPLOneri0.Text
                .Fields("Oneri1").Value = I_PD.BPLOneri1.Text
                .Fields("Oneri2").Value = I_PD.BPLOneri2.Text
                .Fields("Oneri3").Value = I_PD.BPLOneri3.Text
                .Fields("Oneri4").Value = I_PD.BPLOneri4.Text
                .Fields("OneriOng0").Value = I_PD.BPLOneriOng0.Text
                .Fields("OneriOng1").Value = I_PD.BPLOneriOng1.Text
                .Fields("OneriOng2").Value = I_PD.BPLOneriOng2.Text
                .Fields("OneriOng3").Value = I_PD.BPLOneriOng3.Text
                .Fields("OneriOng4").Value = I_PD.BPLOneriOng4.Text

            End If
            .Fields("NettoInBusta").Value = I_PD.BPLEmolumentoNetto.Text
            .Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm
            .Fields("ArrPrecedente").Value = 0
            .Fields("ArrAttuale").Value = 0
            .Fields("AccontiPagamenti").Value = 0

            ' A filled Acconti box sets the advance total. It also overwrites DataReport, even
            ' when that box failed the IsDate check above.
            If Not IsNothing.IsNt(I_PD.BPLAcconti.Text) Then
                .Fields("AccontiPagamenti").Value = CDbl(I_PD.BPLAcconti.Text) + 0
                .Fields("DataReport").Value = I_PD.BPLDataReport.Text
            Else
                .Fields("AccontiPagamenti").Value = 0
            End If
            '*****************************SCRIVI SOLO se C'è dentro un valore altrimenti sporca il campo
            'e non è possibile fare le uguaglianze
            If Not IsNothing.IsNt(I_PD.BPLAcconti.Text) Then
                ' Advance is added on top of Acconti in this total. For example, Acconti 100 and
                ' Advance 50 leave AccontiPagamenti at 150.
                .Fields("AccontiPagamenti").Value = .Fields("AccontiPagamenti").Value + I_PD.BPLAdvance.Text + 0
                .Fields("DataReport").Value = I_PD.BPLDataReport.Text
            Else
            End If
            ' The transaction number is written to the row here, so a newly added header gets the
            ' key it was searched by.
            .Fields("numerotransazione").Value = I_PD.BPLNumeroTransazione.Text
            Cn_rcd1Update(rrcd4)
            .Close()
        End With
        ' This normalises every header in the table, not only the one just saved, so later sums
        ' and comparisons on AccontiPagamenti never meet a null.
        sql = "update bustetesta Set AccontiPagamenti=0 where AccontiPagamenti Is null "
        EseguiSqlComm(sql)
        ' The id returned here is written to the matching header(s) and reused as IdBusta on every
        ' row inserted below.
        Id_Busta = GiveIdBusteT()
        sql = "update bustetesta Set idbusta= " & Id_Busta & " where NumeroTransazione = " &
           CLng(Val(I_PD.BPLNumeroTransazione.Text)) & " And idsedelocale = " & Id_SedeGlobale
        EseguiSqlComm(sql)

        '*****************************************************************************************************
        TblInput = "Select * from BusteDettaglio"
        ' A new detail row is appended on each call, even when the header above was only updated.
        With rrcd14
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            .AddNew()
            .Fields("DataReport").Value = I_PD.BPLDataReport.Text
            ' Descriptions are capped at 60 characters. For example, a 75-character text keeps
            ' only its first 60.
            If Len(I_PD.BPLCampoDes.Text) < 61 Then
                .Fields("Description").Value = I_PD.BPLCampoDes.Text
            Else
                .Fields("Description").Value = Mid(I_PD.BPLCampoDes.Text, 1, 60)
            End If
            'la scritturazione del conto dell'acconto va bene qui in quanto consente la stampa
            .Fields("IdBusta").Value = Id_Busta
            .Fields("idconto").Value = I_PD_Variabili.PD_ContoCp
            .Fields("IdProgettoAdmin").Value = I_PD_Variabili.PD_ContattoCp
            ' The linked account is derived from the account just assigned, so idconto must be set
            ' before this line.
            .Fields("idconto1").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = I_PD_Variabili.PD_ProgR
            ' Above 1001 the amount is kept in the importo fields, and the euro fields are
            ' converted by CambiUtilizza.Cambio using the currency text and the report date.
            ' Otherwise the amount is stored directly as euro.
            If I_PD_Variabili.PD_Val > 1001 Then
                .Fields("importodepositi").Value = I_PD.BPLEurodepositi.Text
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = CambiUtilizza.Cambio(I_PD.BPLDcValuta.Text,
                    .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                .Fields("europrelievi").Value = CambiUtilizza.Cambio(I_PD.BPLDcValuta.Text,
                    .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
            Else
                .Fields("eurodepositi").Value = I_PD.BPLEurodepositi.Text
                .Fields("europrelievi").Value = 0
            End If

            ' The whole amount is attributed to the single project set above.
            .Fields("LPercProgetto").Value = 100
            .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text

            Cn_rcd1Update(rrcd14)
            Close_rrcd()
        End With
        '************************ -*-*-*-*-*-*-*-*-*-*-**-*-*-*-**-*-*-*-*-*-*-*-*-*-
        If IsNothing.IsNt(I_PD.BPLN_Pagamento.Text) And IsNothing.IsNt(I_PD.BPLAdvance.Text) And IsNothing.IsNt(I_PD.BPLAcconti.Text) And IsNothing.IsNt(I_PD.BPLAdvance.Text) Then
            Exit Sub
        End If

        '********************************************************************************************************
        If Not IsNothing.IsNt(I_PD.BPLN_Pagamento.Text) And Not IsNothing.IsNt(I_PD.BPLAcconti.Text) Then
            TblInput = "Select * from busteTestaPagamento "
            With rrcd14
                .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                .AddNew()
                .Fields("DataReport").Value = I_PD.BPLDataReport.Text
                .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                .Fields("IdBusta").Value = Id_Busta
                .Fields("idconto").Value = I_PD_Variabili.PD_ContoCp
                .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                ' The "Pag. " prefix uses 5 of the 60 characters. For example, a 58-character
                ' description becomes "Pag. " plus its first 55 characters.
                If Len("Pag. " & I_PD.BPLCampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & I_PD.BPLCampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & I_PD.BPLCampoDes.Text, 1, 60)
                End If
                ' Unlike the detail row, a payment is booked as a withdrawal (prelievi), with
                ' deposits at zero; the same currency split applies.
                If I_PD_Variabili.PD_Val > 1001 Then
                    .Fields("importoprelievi").Value = I_PD.BPLAcconti.Text
                    .Fields("importodepositi").Value = 0
                    .Fields("eurodepositi").Value = CambiUtilizza.Cambio(I_PD.BPLDcValuta.Text,
                    .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    .Fields("europrelievi").Value = CambiUtilizza.Cambio(I_PD.BPLDcValuta.Text,
                    .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                Else
                    .Fields("europrelievi").Value = I_PD.BPLAcconti.Text
                    .Fields("importoprelievi").Value = 0
                End If

                .Fields("IdValuta").Value = I_PD_Variabili.PD_Val
                .Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR
                ' The payment row is keyed by the payment number, not by the envelope's
                ' transaction number.
                .Fields("numerotransazione").Value = I_PD.BPLN_Pagamento.Text
                .Fields("idsedelocale").Value = Id_SedeGlobale
                .Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm
                .Fields("idsede").Value = I_PD_Variabili.PD_SedeCom
                ' The payment date is taken from the envelope date, not from the report date.
                .Fields("DataPagamento").Value = I_PD.BPLDatabusta.Text
                '*************************************************************
                Cn_rcd1Update(rrcd14)
                '*************************************************************
            End With
        End If
        ' Runs whether or not the Acconti payment row was written.
        Close_rrcd()

        '*************************************************************************************************
        ' qui vanno inseriti gli Advance e gli altri pagamenti fatti
        '
        '*************************************************************************************************

        If Not IsNothing.IsNt(I_PD.BPLAdvance.Text) Then

            ' The Advance row is written independently of the Acconti row, so both can be added
            ' for the same envelope.
            If Not IsNothing.IsNt(I_PD.BPLAdvance.Text) Then
                TblInput = "select * from busteTestaPagamento "
                With rrcd14
                    .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    .AddNew()
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text
                    .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                    .Fields("IdBusta").Value = Id_Busta
                    ' Advances post to the account returned by F_AnticipiEspatriati instead of the
                    ' envelope's contact account, and the linked group is derived from it.
                    .Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_AnticipiEspatriati()
                    .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                    ' "Advance " is 8 characters, so descriptions longer than 52 characters are
                    ' cut to fit 60.
                    If Len("Advance " & I_PD.BPLCampoDes.Text) < 61 Then
                        .Fields("Description").Value = "Advance " & I_PD.BPLCampoDes.Text
                    Else
                        .Fields("Description").Value = Mid("Advance " & I_PD.BPLCampoDes.Text, 1, 60)
                    End If
                    If I_PD_Variabili.PD_Val > 1001 Then
                        .Fields("importoprelievi").Value = I_PD.BPLAdvance.Text
                        .Fields("importodepositi").Value = 0
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(I_PD.BPLDcValuta.Text,
                    .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(I_PD.BPLDcValuta.Text,
                    .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                    Else
                        ' In the non-converted case the Advance amount goes straight into
                        ' europrelievi, with importoprelievi at zero.
                        .Fields("europrelievi").Value = I_PD.BPLAdvance.Text
                        .Fields("importoprelievi").Value = 0
                    End If

                    .Fields("IdValuta").Value = I_PD_Variabili.PD_Val
                    .Fields("idprogettorendiconto").Value = I_PD_Variabili.PD_ProgR
                    ' This row carries its own Advance transaction number, separate from the
                    ' envelope and payment numbers.
                    .Fields("numerotransazione").Value = I_PD.BPLN_Advance.Text
                    .Fields("idsedelocale").Value = Id_SedeGlobale
                    .Fields("IdSedeAmm").Value = I_PD_Variabili.PD_SedeAmm
                    .Fields("idsede").Value = I_PD_Variabili.PD_SedeCom
                    .Fields("DataPagamento").Value = I_PD.BPLDatabusta.Text
                    '**********************************************************************
                    Cn_rcd1Update(rrcd14)
                    '*********************************************************************
                    Close_rrcd()
                End With
            End If
            '*******************************************************************************************************

        End If

    End Sub
End Module
