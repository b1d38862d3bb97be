' Posts a transfer between two reporting projects as four rows in the partitadoppia table, taking
' the date, description and amounts from the I_PD_Fondi form. The first pair of rows shares one
' transaction number and is booked in currency PD_ValCr against project PD_ProgRDiv. In that pair
' the transit account gives the withdrawal and the account from F_ContoInvii takes the deposit.
' The second pair gets a new number, is booked in currency PD_Val against PD_ProgR, and runs the
' other way. Both numbers are written back to the form and then passed as a range to
' P_AggiornaLocoSerie. The routine relies on module-level state set beforehand: the PD_* project,
' currency and site values, an open Cn and the rrcd4 recordset.
Partial Module I_PD_FondiContab
    Public Sub AggLgg_CambioStorni()
        ' Nothing is posted when both projects are the same. This exit comes before the error
        ' handler and before Torna, so no number is drawn and P_AggiornaLocoSerie is not called.
        If PD_ProgR = PD_ProgRDiv Then Exit Sub
Salta:
        ' Any failing line jumps to Errore_, which shows the error, cancels the pending row
        ' and then goes to Torna.
        On Error GoTo Errore_
        Dim ncCFornitori As Double
        ' Counter account for the two middle rows: it takes the deposit in the first pair and
        ' gives the withdrawal in the second.
        ncCFornitori = F_ContoInvii()
        ' Transit account for the outer rows: it gives the withdrawal in the first row and takes
        ' the deposit in the fourth.
        TCOMC_contoTransitorio = TCOMC_ContoTransfers
        Dim VAlLoc As Double, TCambio As Decimal
        If Not IsNt(PD_ProgRDiv) And PD_ProgRDiv > 10000001 Then
            PD_SedeComDiv = Sede_progetto(PD_ProgR)
        End If
        ' PD_SedeCom is refreshed only for ids above 10000001. Otherwise it keeps the value it
        ' already holds, which then becomes the fallback IdSedeCompetenza of the last two rows.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If
        ' Captured once and reused in two places: as the euro amount of the first pair when
        ' PD_ValCr is not 1001, and as the euro deposit of the fourth row, which then matches the
        ' euro withdrawal of the third row.
        TCOMC_Received = I_PD_Fondi.TCOMNetTransferred.Text
        ' The rate text is only checked here; the rates written to the rows come from F_TassoPd. A
        ' non-numeric value leaves before any number is drawn or row added, and since this exits
        ' directly, Torna does not run.
        If Not IsNumeric(I_PD_Fondi.TCOMExcRate_C.Text) Then
            Exit Sub
        End If
        ' VAlLoc receives the next transaction number from this call. Both rows of the first pair
        ' share it, and it becomes the start of the range handed to P_AggiornaLocoSerie.
        AggiornaProgressivoPrimaNota(VAlLoc)
        I_PD_Fondi.TCOMNumTrGcC.Text = VAlLoc
        NrInizio = VAlLoc
        ' The filter matches no stored rows, so the recordset opens empty and serves only as a
        ' target for AddNew. Cursor type 1 and lock type 2 are ADO's keyset cursor and pessimistic
        ' locking.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, Cn, 1, 2)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = TCOMC_contoTransitorio
        ' The group is looked up from the account just assigned, so idconto must be set before
        ' this line.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' For currency 1001 the local column stays 0 and the gross amount goes into the euro
        ' column. It is copied back into the local column further down, so both columns end equal.
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TCOMGrossbirr.Text
            rrcd4.Fields("europrelievi").Value = TCOMC_Received
        Else
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TCOMGrossbirr.Text
        End If


        ' Negative amounts move to the opposite column as positives. For example importoprelievi =
        ' -250 becomes importodepositi = 250 with importoprelievi = 0. The local and euro pairs
        ' are handled separately, each checked deposit-first.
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


        ' IdValuta is set after the amounts, and the 1001 check below reads it back from the row.
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = VAlLoc
        ' Ids above 10000001 take the site of competence from F_SedeProgetto; ids of 10000001 or
        ' below fall back to PD_SedeComDiv.
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(PD_ProgRDiv)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        End If

        ' PD_SedeAmmDiv is module state. Once filled here it is not cleared by this routine, so
        ' the second row and later calls reuse it.
        If IsNt(PD_SedeAmmDiv) Then
            PD_SedeAmmDiv = rrcd4.Fields("IdSedeCompetenza").Value
        End If

        On Error GoTo Errore_
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv
        On Error GoTo Errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' With currency 1001 the local columns are overwritten by the euro columns, so the rate
        ' products below are computed on the euro figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' The rate depends on currency, report date and reporting project. The second row has the
        ' same three values, so it reuses this TCambio without a new lookup.
        TCambio = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Reporting amounts are the local amounts times the rate, and TassoCambio stores the
        ' inverse. For example, importoprelievi 1000 with TCambio 0.25 gives AvereRendiconto 250
        ' and TassoCambio 4.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TCambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TCambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        ' A zero rate makes this division fail, and the error handler then stops the routine.
        rrcd4.Fields("TassoCambio").Value = 1 / TCambio
        rrcd4.Fields("Dividi").Value = 1
        ' Update stores this row before the next AddNew. A later failure cancels only the pending
        ' row, so rows already updated stay stored.
        rrcd4.Update()

        ' Second row of the first pair: same number, currency and project as the first, with the
        ' amount in the deposit columns of the counter account, so the pair balances.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = ncCFornitori
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_ValCr
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TCOMGrossbirr.Text
            rrcd4.Fields("eurodepositi").Value = TCOMC_Received
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.TCOMGrossbirr.Text
        End If

        ' The withdrawal columns are set to 0 so the sign checks below compare defined values;
        ' only a negative deposit can then cause a swap.
        rrcd4.Fields("importoprelievi").Value = 0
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
        rrcd4.Fields("numerotransazione").Value = VAlLoc
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(PD_ProgRDiv)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
        End If
        If IsNt(PD_SedeAmmDiv) Then
            PD_SedeAmmDiv = rrcd4.Fields("IdSedeCompetenza").Value
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv
        On Error GoTo Errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' No new rate lookup here: TCambio still holds the value fetched for the first row, which
        ' had the same currency, date and project.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TCambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TCambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / TCambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        ' A second number is drawn for the second pair. NrFine reads it back from the form text,
        ' closing the range that starts at NrInizio.
        AggiornaProgressivoPrimaNota(VAlLoc)
        I_PD_Fondi.TCOMNumTrGcS.Text = VAlLoc
        NrFine = I_PD_Fondi.TCOMNumTrGcS.Text
        ' Second pair, booked against PD_ProgR in currency PD_Val. This row withdraws from the
        ' counter account, and the last row deposits to the transit account.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = ncCFornitori
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' For currency 1001 the local withdrawal starts at 0 and is later copied from the euro
        ' withdrawal.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.TCOMAmountInCurrency.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' The euro withdrawal comes from the form for every currency, unlike the first pair, where
        ' the euro column depends on PD_ValCr.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TCOMNetTransferred.Text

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
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = VAlLoc
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(PD_ProgR)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        On Error GoTo Errore_
        ' PD_SedeAmm is filled from this row's site of competence only when empty, and the last
        ' row reuses it.
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error GoTo Errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' A fresh rate is fetched because this pair uses PD_Val and PD_ProgR. The last row reuses
        ' it.
        TCambio = F_TassoPd(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TCambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TCambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / TCambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("Description").Value = I_PD_Fondi.TCOMDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = TCOMC_contoTransitorio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TCOMIddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.TCOMAmountInCurrency.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro deposit uses the value captured at the start, so it equals the euro withdrawal
        ' of the previous row.
        rrcd4.Fields("eurodepositi").Value = TCOMC_Received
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
        rrcd4.Fields("numerotransazione").Value = VAlLoc
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(PD_ProgR)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        End If
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        End If
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error GoTo Errore_
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Uses the rate fetched for the third row, which shares currency, date and project with
        ' this one.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TCambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TCambio
        rrcd4.Fields("IsoValuta").Value = C_valR
        rrcd4.Fields("TassoCambio").Value = 1 / TCambio
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
' Reached after the fourth row or from the error path. The number range is passed on even when
' posting stopped part way, and NrInizio and NrFine are then reset to 0.
Torna:
        Close_rrcd()
        P_AggiornaLocoSerie(NrInizio, NrFine, Id_SedeGlobale)
        NrInizio = 0
        NrFine = 0
        Exit Sub
Errore_:
        MsgBox(Err.Description)
        Resume Annulla
Annulla:
        ' Errors are ignored from here on, so CancelUpdate cannot re-enter the handler when no row
        ' is pending.
        On Error Resume Next
        rrcd4.CancelUpdate()
        GoTo Torna
    End Sub

End Module
