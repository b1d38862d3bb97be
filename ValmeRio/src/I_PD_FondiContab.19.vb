' Writes four double-entry rows to partitadoppia for project 10000001, with reporting project
' PD_ProgR, taking the date, description, amounts and transaction numbers from controls on the
' I_PD_Fondi form. The rows form two pairs, each pairing the account from F_ContoTransfers with
' the one from F_ContoInvii, with equal amounts on opposite sides. The first pair is in currency
' PD_ValCr under the number in TONGNumTr_C, and the second is in PD_Val under TONGNumTr_S; all
' four rows carry the same euro amount. Module-level state drives the routine, including PD_ProgR,
' PD_ProgRDiv, the seat ids and PD_SedeAmm, which the routine may set and leave set for later
' calls.
Partial Module I_PD_FondiContab
    ''' <summary>
    ''' Takes no arguments; every input is module state or a form control. The first and third rows
    ''' each fetch a rate with F_TassoPd, and the second and fourth rows reuse it. A failure while
    ''' errore1 is active shows the message, cancels any row still being built and leaves through
    ''' esci.
    ''' </summary>
    Sub TONG_LggPrToOngStorni()

        ' When the reporting project equals PD_ProgRDiv, the routine returns before reading the
        ' form or opening the recordset, so nothing is written.
        If PD_ProgR = PD_ProgRDiv Then Exit Sub
        On Error GoTo errore1


        ' Only project ids above 10000001 get their seat from Sede_progetto, and both seat
        ' variables receive the same value. Otherwise PD_SedeComDiv and PD_SedeCom keep what they
        ' held before the call, and that is what the rows store.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then PD_SedeComDiv = Sede_progetto(PD_ProgR)
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)
        ' If the text is not numeric, CDec fails and the routine goes to the error handler before
        ' any row is written.
        TONGC_Received = CDec(I_PD_Fondi.TONGNetTransferred.Text)


        ' The rate text is only checked here and never read. A non-numeric value ends the routine
        ' with no rows and no message, and the rates actually stored come from F_TassoPd.
        If IsNumeric(I_PD_Fondi.TONGExcRate_C.Text) = False Then Exit Sub

        Dim origine As Double

        ' Transaction number for the first pair; it is replaced before the second pair is built.
        ' Non-numeric text jumps to errore1 before rrcd4 is opened here, which is why the handler
        ' checks the recordset state.
        origine = CDbl(I_PD_Fondi.TONGNumTr_C.Text)

        ' The filter on idtransazione 0 only serves to open partitadoppia with a keyset cursor and
        ' pessimistic locking that AddNew can append to; no returned row is read.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' First row: a withdrawal on the F_ContoTransfers account in PD_ValCr, with the euro
        ' amount TONGC_Received.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TONGDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        ' IdGruppo is looked up from the account just stored, so idconto must be set before this
        ' line.
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' For currency 1001 the local amount starts at 0 and is later overwritten by the euro
        ' amount. For any other currency, the gross text is assigned as entered.
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = CStr(I_PD_Fondi.TONGGrossBirr.Text)
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = CDec(TONGC_Received)

        ' These four checks move a negative amount to the opposite column as a positive value, so
        ' no column ends negative. Example: a gross text of -500 puts -500 in importoprelievi,
        ' then the second check writes 500 to importodepositi and 0 to importoprelievi.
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


        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = origine
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        ' PD_SedeAmm is module state. When IsNt flags it, it takes this row's competence seat and
        ' keeps it for the remaining rows and later calls. For example, if it starts flagged, all
        ' four rows get IdSedeAmm equal to PD_SedeComDiv, even the second pair, whose competence
        ' seat is PD_SedeCom.
        If IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If


        ' From here until errore1 is armed again, a failing assignment is skipped and the row is
        ' still saved without it.
        On Error Resume Next
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local columns copy the euro columns after the sign handling. For
        ' example, TONGC_Received 300 makes importoprelievi 300 and importodepositi 0.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' DValuta and AValuta end at zero, because each is an amount multiplied by 0.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        Dim Tassocambio As Decimal
        ' The rate is fetched from this row's currency, date and project and is reused for the
        ' second row; the two rows booked in PD_Val fetch their own rate. Example: a rate of 0.02 on
        ' importodepositi 1000 gives Darerendiconto 20, and TassoCambio is stored as the inverse,
        ' 50.
        On Error GoTo errore1
        ' The rate depends on the row's IdValuta, DataReport and idprogettorendiconto, so those
        ' fields must be set before this call. A failure here goes to errore1, which cancels the
        ' pending row.
        Tassocambio = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), CDate(rrcd4.Fields("DataReport").Value), CDbl(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (Tassocambio)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (Tassocambio)
        ' IsoValuta takes C_valR on every row, whatever IdValuta holds.
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Tassocambio
        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()


        ' Second row: a deposit on the F_ContoInvii account for the same gross and euro amounts as
        ' the first row, on the opposite side.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TONGDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = CStr(I_PD_Fondi.TONGGrossBirr.Text)
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = CDec(TONGC_Received)
        rrcd4.Fields("europrelievi").Value = 0
        ' Same sign handling as the first row, here applied to the deposit side.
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
        rrcd4.Fields("numerotransazione").Value = origine
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        If IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If
        ' Unlike in the first row, this assignment runs under errore1, so a failure aborts and
        ' cancels this row.
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Reuses the first row's rate, since both rows of this pair are in PD_ValCr. These lines
        ' run under Resume Next, so a failure leaves a field unset instead of stopping.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (Tassocambio)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (Tassocambio)
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Tassocambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        On Error GoTo errore1
        ' The second pair uses the number from TONGNumTr_S. This value is also the one passed to
        ' P_AggiornaLoco at the end.
        origine = CDbl(I_PD_Fondi.TONGNumTr_S.Text)
        ' Third row: a withdrawal on the F_ContoInvii account in PD_Val, using the amount in that
        ' currency from TONGAmountInCurrency.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TONGDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        If PD_Val <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = CStr(I_PD_Fondi.TONGAmountInCurrency.Text)
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' The euro amount is the net-transferred text assigned directly rather than the parsed
        ' TONGC_Received; both come from the same control.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TONGNetTransferred.Text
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
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = origine
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

        ' The second pair uses PD_SedeCom as its competence seat, while the first pair used
        ' PD_SedeComDiv.
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        On Error Resume Next
        If IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo errore1
        ' A fresh rate for PD_Val, fetched after this row's currency, date and reporting project
        ' are set; the fourth row reuses it.
        Tassocambio = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), CDate(rrcd4.Fields("DataReport").Value), CDbl(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (Tassocambio)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (Tassocambio)

        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Tassocambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' Fourth row: a deposit on the F_ContoTransfers account in PD_Val, the counterpart of the
        ' third row.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TONGDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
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

        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = CStr(I_PD_Fondi.TONGAmountInCurrency.Text)
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If


        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = CDec(TONGC_Received)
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
        rrcd4.Fields("numerotransazione").Value = origine
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        If IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Uses the third row's rate, because both rows of the second pair are in PD_Val.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (Tassocambio)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (Tassocambio)
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Tassocambio
        rrcd4.Fields("Dividi").Value = 1

        ' Resume Next is still active from above, so an error from this Update does not reach
        ' errore1.
        rrcd4.Update()

        rrcd4.Close()

        ' origine now holds the TONGNumTr_S number, so only the second pair's number is passed,
        ' together with the current seat.
        CreaViewes_14.P_AggiornaLoco(origine, Id_SedeGlobale)

esci:
        ' Common exit, reached after a normal finish and, through Resume esci, after a handled
        ' error.
        Close_rrcd()
        Exit Sub
errore1:
        ' Reports the error text in a message box; the routine then leaves through esci and does
        ' not retry.
        MsgBox(Err.Description)
        ' A pending row would keep rrcd4 open.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Resume esci
    End Sub
End Module
