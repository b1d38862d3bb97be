' Writes one transaction as four double-entry rows in partitadoppia, then adds a link record in
' partitadoppiaCollegate that names the form for that transaction. Fhq_LggToHq takes amounts,
' dates and the description from the I_PD_Fondi form. It takes accounts, currency, project and
' offices from shared module variables (PD_ProgR, PD_Val, PD_ContoAppoggio, PD_ContoBanca,
' PD_SedeCom, PD_SedeAmm). A transaction number is allocated first and stamped on every row and on
' the link record. The shared recordset rrcd4 is opened once, appended to four times and closed
' before the local series update and the link record. NrInizio and NrFine hold the number while
' the Sub runs and are cleared at L1.
Imports ADODB
Partial Module I_PD_FondiContab

    ''' <summary>
    ''' Expects the shared connection cn to be open and rrcd4 and rrcd3 to be closed on entry,
    ''' because each is opened here without checking its state.
    ''' </summary>
    Public Sub Fhq_LggToHq()
        ' Only errors raised before the first On Error Resume Next reach errore. That statement
        ' replaces this handler for the rest of the Sub, so later failures are skipped one
        ' statement at a time.
        On Error GoTo errore
        Dim Numerotransazione As Double
        ' For a reporting project above 10000001, PD_SedeCom comes from Sede_progetto. PD_ProgR is
        ' then read back from xx with CDbl, so any change the call makes to its Object argument
        ' carries over.
        If Not IsNt(PD_ProgR) = True And PD_ProgR > 10000001 Then
            Dim xx As Object
            xx = PD_ProgR
            PD_SedeCom = Sede_progetto(xx)
            PD_ProgR = CDbl(xx)
        End If
        ' For currency id 1001 the rate text is forced to 1. The text is only tested by IsNumeric
        ' below; the rate that is stored comes from F_TassoPd.
        If PD_Val = 1001 Then I_PD_Fondi.FhqExchangeRate.Text = 1
        ' Leaves without a message, before any number is allocated or any row is written.
        If Not IsNumeric(I_PD_Fondi.FhqExchangeRate.Text) Then Exit Sub
        ' The value Numerotransazione holds after this call is shown to the user, copied to
        ' FhqNrTr, and used for all four rows and the link record.
        AggiornaProgressivoPrimaNota(Numerotransazione)
        MsgBox(S_InfoRcdNr() & Numerotransazione)
        I_PD_Fondi.FhqNrTr.Text = Numerotransazione

        NrInizio = Numerotransazione
        NrFine = Numerotransazione

        Dim xxDare As Object
        Dim StringaV As String
        Dim Cambio As Decimal

        ' The recordset is used only to append rows through AddNew, opened as a keyset with
        ' pessimistic locking so each AddNew and Update can be written back.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        'partita doppia prima riga
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FhqIdDataBil.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.FhqDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        '"Costo-->cassa banca (banconote.--> benef.
        rrcd4.Fields("idconto").Value = PD_ContoAppoggio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        ' All four amount fields start at 0, so the side that is not filled is zero rather than
        ' empty when the sign checks below compare it.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.FhqGrossbirr.Text
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.FhqNetTransferred.Text
        ' Negative amounts move to the opposite side as positives. For example, a gross of -500
        ' gives importoprelievi -500, then the next line sets importodepositi to 500 and
        ' importoprelievi to 0. Deposits are tested first while still 0, so here only the
        ' withdrawal-to-deposit flip can act.
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Numerotransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        ' PD_SedeAmm is a shared variable, so defaulting it here keeps the value for rows 2 to 4
        ' and after the Sub returns.
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        ' From here on a failing assignment is skipped and execution continues on the next
        ' statement, leaving that field at whatever it held.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local amount columns are overwritten by the euro ones. With a
        ' gross of 1000 and a net of 950, importoprelievi ends at 950.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by 0 leaves DValuta and AValuta at zero for numeric amounts.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' IdValuta is passed to StringaValuta through the Object xxDare and written back, so any
        ' change the call makes to it lands in the row.
        xxDare = rrcd4.Fields("IdValuta").Value
        StringaV = StringaValuta(xxDare)
        rrcd4.Fields("IdValuta").Value = xxDare
        ' Cambio is fetched once, from row 1's DataReport and project, and reused for rows 2 to 4.
        ' Those rows carry the same FhqIddate report date and PD_ProgR.
        Cambio = F_TassoPd(StringaV, rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' The report amounts are the row amounts times Cambio, and TassoCambio is its inverse.
        ' With Cambio 0.5 and importoprelievi 1000, AvereRendiconto is 500 and TassoCambio is 2.
        ' If Cambio is 0, the division fails and is skipped under Resume Next.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        ' Each row is committed before the next AddNew, so rows already updated stay written even
        ' if a later row fails.
        rrcd4.Update()
        'partita doppia 2 riga
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FhqIdDataBil.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.FhqDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        '"Costo-->cassa banca (banconote.--> benef.
        rrcd4.Fields("idconto").Value = PD_ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = I_PD_Fondi.FhqGrossbirr.Text
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.FhqNetTransferred.Text
        ' The withdrawal fields are zeroed again after the deposits are set, so the sign checks
        ' only see the deposit amounts as nonzero.
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0


        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Numerotransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        ' No default is applied here, because row 1 has already filled PD_SedeAmm from PD_SedeCom
        ' if it was IsNt.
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        '-----------------------------------------------
        rrcd4.AddNew()
        ' Rows 3 and 4 form the second pair: withdrawals on F_ContoTransfers and matching deposits
        ' on F_ContoInvii.
        rrcd4.Fields("idprogetto").Value = 10000001
        ' Unlike rows 1 and 2, which take dataTransazione from FhqIdDataBil, rows 3 and 4 take it
        ' from FhqIddate.
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.FhqDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.FhqGrossbirr.Text
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.FhqNetTransferred.Text
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Numerotransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        ' For a reporting project above 10000001 the office comes from F_SedeProgetto(PD_ProgR);
        ' otherwise PD_SedeCom is used. Rows 1 and 2 always use PD_SedeCom.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(PD_ProgR)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        ' Has an effect only if PD_SedeAmm is still IsNt after the default in row 1.
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        On Error Resume Next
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        '-----------------------------------------------
        'partita doppia quarta riga
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.FhqDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' Fourth row: the same amounts as row 3, as deposits on F_ContoInvii, with the same office
        ' choice.
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.FhqIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("importodepositi").Value = I_PD_Fondi.FhqGrossbirr.Text
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.FhqNetTransferred.Text
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1 : rrcd4.Fields("importodepositi").Value = 0
        If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1 : rrcd4.Fields("importoprelievi").Value = 0
        If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1 : rrcd4.Fields("eurodepositi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1 : rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Numerotransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(PD_ProgR)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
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

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' rrcd4 is closed before the series update and the link record.
        rrcd4.Close()
        ' NrInizio is passed as both bounds because this run writes exactly one transaction
        ' number; NrFine holds the same value.
        P_AggiornaLocoSerie(NrInizio, NrInizio, Id_SedeGlobale)
' This point is reached only after the rows; errore resumes past the link record at L1, so no link
' record is attempted when an earlier step failed.
L0:
        ' The link record is written only when a transaction number is present.
        If Not IsNt(NrInizio) Then
            With rrcd3
                ' Opened with a filter on numerotransazione 0 only so that a new link row can be
                ' appended.
                sql = "select * from partitadoppiaCollegate where numerotransazione = 0"
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .AddNew()
                ' The form name depends on which special account PD_ContoAppoggio matches. Both
                ' F_ContoTransfersDaLoco and F_ContoInviiTraloco map to TransferhqToHq, and any
                ' other account gets M_partitadoppia_errori.
                If PD_ContoAppoggio = F_ContoPrestitiAProgetti() Then
                    .Fields!Form.Value = "TransfersInviaPR"
                ElseIf PD_ContoAppoggio = F_ContoTransfersDaLoco() Then
                    .Fields!Form.Value = "TransferhqToHq"
                ElseIf PD_ContoAppoggio = F_ContoInviiTraloco() Then
                    .Fields!Form.Value = "TransferhqToHq"
                Else
                    .Fields!Form.Value = "M_partitadoppia_errori"
                End If

                .Fields!idsede.Value = Id_SedeGlobale
                ' numerotransazione is written as 0 and then replaced by NrInizio below, so the
                ' stored value is NrInizio; the three numbered columns stay 0.
                .Fields!numerotransazione.Value = 0
                .Fields("NumeroTransazione1").Value = 0
                .Fields("NumeroTransazione2").Value = 0
                .Fields("NumeroTransazione3").Value = 0
                .Fields("numerotransazione").Value = NrInizio
                .Update()
                .Close()
            End With
        End If
L1:
        ' Clearing the shared counters keeps a later run from reusing this transaction number.
        NrInizio = 0
        NrFine = 0
        ' Ends the Sub here, so the errore block runs only when an error sends control to it.
        Return
errore:
        ' Shows the error, then closes rrcd4 if it is open.
        MsgBox(Err.Description)
        If rrcd4.State = ObjectStateEnum.adStateOpen Then
            ' A pending AddNew is cancelled before closing, so a half-filled row is not written.
            ' Rows already committed by Update remain in the table.
            If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' Resuming at L1 skips any rows not yet written and the link record, but still clears
        ' the counters.
        Resume L1
    End Sub


End Module
