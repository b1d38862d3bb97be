' Posts a currency-exchange transfer as a journal entry of up to three rows in partitadoppia, all
' added through the shared recordset rrcd4 and stamped with one journal number. The form's gross
' amount, bank charges and rate give a received amount and a difference (C_bank). A new number is
' allocated before any row is written. Rows go to the transfer account, the bank account and, only
' when charges are numeric and not IsNt, the expense account. On success the recordset is closed
' and P_AggiornaLoco gets the number; on error the pending row is cancelled and Close_rrcd still
' runs.
Imports ADODB

Partial Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads form controls and writes the shared values C_received, C_Transferred, C_bank,
    ''' Id_Progetto, C_SedeCompetenza_C and C_SedeAmm1, which stay set after the call.
    ''' </summary>
    Private Sub AggLgg_CambioCarica()
        ' Holds the journal number shown to the user and written to every row of this entry.
        Dim P_NumeroRecord As Double

        ' Only a project above 10000001 replaces the competence site; otherwise whatever
        ' C_SedeCompetenza_C already held is used by the rows below.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        ' Outside 1001, a non-numeric rate exits before a journal number is allocated or any row is written.
        If IsNumeric(ExchangeRate_C.Text) = False And C_ValutaC <> 1001 Then Exit Sub
        ' Forcing the rate to 1 for currency 1001 makes the division below leave the received
        ' amount unchanged.
        If C_ValutaC = 1001 Then ExchangeRate_C.Text = 1
        ' Received is gross minus charges, with empty charges counting as zero: gross 10000 and
        ' charges 150 give 9850.
        received.Text = CDbl(grossbirr.Text) + 0 - (If(IsNt(Bankcharges.Text) = True, 0, CDbl(Bankcharges.Text)) + 0)
        ' The received amount is converted at the typed rate and rounded to 2 decimals: 9850 / 50
        ' = 197.00.
        C_received = CDbl(received.Text) / CDbl(ExchangeRate_C.Text)
        C_received = Math.Round(C_received, 2)
        C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text), 2)
        ' C_bank is the typed converted amount minus the converted received amount: 200.00 -
        ' 197.00 = 3.00. It becomes the expense row's converted amount.
        C_bank = C_Transferred - C_received
        ' With no charges the received side equals the transferred side, so the rows carry no
        ' difference.
        If IsNt(Bankcharges.Text) = True Then
            C_received = C_Transferred
            C_bank = 0
        End If
        If IsNt(Bankcharges.Text) = True Then
            C_received = C_Transferred
            C_bank = 0
        End If
        ' For currency 1001 the difference is taken in the typed amounts instead: 10000 - 9850 =
        ' 150, the charges themselves.
        If C_ValutaC = 1001 Then
            C_bank = CDbl(grossbirr.Text) + 0 - (CDbl(received.Text) + 0)
        End If
        ' Id_Progetto and the journal number are both set before any row is written, so all rows
        ' of this entry carry the same number.
        Id_Progetto = C_progetto_Crendiconto_C
        AggiornaProgressivoPrimaNota(P_NumeroRecord)
        MsgBox(S_InfoRcdNr & P_NumeroRecord)
        Numerotransazione_C.Text = P_NumeroRecord
        ' The recordset is opened only as the target for AddNew. The keyset cursor with
        ' pessimistic locking allows new rows to be written.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' From here any error jumps to ERR_Renamed. Rows already committed with Update stay in the
        ' table.
        On Error GoTo ERR_Renamed
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' Row one books the outgoing side on the transfer account under project 10000001.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers
        ' IdGruppo is looked up from the account just stored in the row.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' Outside 1001 the row withdraws the gross in the original currency and C_Transferred in
        ' the converted column. For 1001 only the converted column gets the gross, and it is
        ' copied across further down.
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = C_Transferred
        Else
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = grossbirr.Text
        End If
        ' These four checks move any negative amount into the opposite column as a positive value,
        ' so stored amounts are never negative. For example, importoprelievi -50 becomes
        ' importodepositi 50 and importoprelievi 0.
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
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = P_NumeroRecord
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        ' A project above 10000001 supplies its own competence site; otherwise the value from the
        ' top of the method is used.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        ' An empty C_SedeAmm1 defaults to the competence site. Rows two and three reuse this value
        ' without checking it again.
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo ERR_Renamed
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the original-currency columns mirror the converted columns, so both
        ' pairs hold the same amounts.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' The reporting amounts are the original-currency amounts times F_TassoRendiconto for the
        ' row's currency, report date and project. TassoCambio stores the reciprocal of that rate.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Row one is committed before row two starts, so a later error leaves it in place.
        rrcd4.Update()


        ' Row two books the received amount as a deposit on the bank account.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' Outside 1001 the deposit is received.Text in the original currency and C_received in the
        ' converted currency. For 1001 received.Text goes to the converted column and is copied
        ' back below.
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importodepositi").Value = received.Text
            rrcd4.Fields("eurodepositi").Value = C_received
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = received.Text
        End If
        ' The withdrawal columns are cleared, so this row carries only the deposit side.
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
        rrcd4.Fields("numerotransazione").Value = P_NumeroRecord

        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        ' Reuses the administrative site settled for row one.
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo ERR_Renamed
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
        ' The charges row is skipped when Bankcharges is non-numeric or IsNt. The jump still
        ' closes the recordset and runs P_AggiornaLoco.
        If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) = True Then GoTo salta1


        rrcd4.AddNew()
        ' Unlike rows one and two, the project comes from the expense account through
        ' Progetto_Collegato, and IdProgettoAdmin is filled from C_Contatto.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' Outside 1001 the original deposit is the typed charges. The converted deposit is C_bank
        ' in both cases, for example 3.00 or 150. A negative C_bank is moved into europrelievi by
        ' the checks below.
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = C_bank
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
        rrcd4.Fields("numerotransazione").Value = P_NumeroRecord

        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo ERR_Renamed
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
' After this label errors are ignored, so a failed close does not reach the handler.
salta1:
        On Error Resume Next
        rrcd4.Close()
        ' Receives the journal number and the global site only after every row of the entry has
        ' been written.
        P_AggiornaLoco(P_NumeroRecord, Id_SedeGlobale)
' Reached both on normal completion and from the handler through Resume Fine, so Close_rrcd runs
' on both paths.
Fine:
        Close_rrcd()

        Exit Sub
' Shows the error, then cancels a row still pending from AddNew if the recordset is open and
' editing, so no half-filled row is left before Fine closes everything.
ERR_Renamed:
        MsgBox(Err.Description)
        If rrcd4.State = ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Resume Fine
    End Sub

End Class
