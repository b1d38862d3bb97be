' Posts a balanced transfer as four rows in the partitadoppia table, in two pairs, and refreshes
' after each pair. The first pair uses the transaction number from NumeroTransazioneGcC, currency
' C_ValutaC and project C_progetto_Crendiconto_C: the transit account takes the withdrawal and
' account gcd takes the matching deposit. The second pair uses NumeroTransazioneGcS, currency
' C_ValutaSC and project C_ProgettoRendiconto, with the sides reversed: gcd withdraws and the
' transit account receives. Every row gets its amounts from the form's text boxes and shares the
' sede values held in C_SedeAmm1, C_SedeAmm, C_SedeC and C_SedeCompetenza_C. P_AggiornaLoco runs
' once per pair, right after that pair's rows are saved and the recordset is closed.
Partial Friend Class TransfersHQCompensazioniCorr
    Inherits Form

#Region "Methods"
    ''' <summary>
    ''' Writes four ledger rows directly from the current form values. If any step fails, rows
    ''' already committed with Update stay in the table.
    ''' </summary>
    Private Sub Aggiorna_Lgg_Sede()
        Dim gcd As Double
        Dim Passaggio, Sede_Passaggio As Double
        ' When both project ids are equal, nothing is posted. The exit comes before error handling
        ' is armed, and no recordset is open at that point, so no cleanup is needed.
        If C_progetto_Crendiconto_C = C_ProgettoRendiconto Then Exit Sub
        ' From here on, a runtime error jumps to the handler at the end, which closes the
        ' recordsets and passes it back to Command1_Click. No later rows are built and the ledger
        ' refresh does not run.
        On Error GoTo ERRORE
        ' Only idconto from row id = 1 is used. It becomes gcd, the counter account for both
        ' pairs. If that row does not exist, reading the field raises an error that goes to the
        ' handler.
        rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, 3, 3)
        gcd = rrcd0("idconto").Value
        rrcd0.Close()
        ' The transit account is used by the first and the fourth row.
        C_ContoTransitorio = F_ContoCompensazioni()
        ' The competence sede is looked up only for ids above 10000001. Otherwise
        ' C_SedeCompetenza_C keeps whatever value it already had, and that value is the fallback
        ' for the first pair.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)
        End If
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
        End If
        ' C_received keeps the net transferred text. It becomes the euro amount of the first,
        ' second and fourth rows, so the euro columns of each pair match.
        C_received = NetTransferred.Text
        ' A non-numeric exchange rate stops the method quietly. No row is written and
        ' P_AggiornaLoco does not run.
        If Not IsNumeric(ExchangeRate_C.Text) = True Then Exit Sub
        ' Passaggio is a Double, so the text is converted implicitly. Non-numeric text raises an
        ' error and control goes to the handler.
        Passaggio = NumeroTransazioneGcC.Text
        Sede_Passaggio = VariabiliComuni.Sede_Passaggio
        ' The recordset is used only as the target for AddNew. ADO cursor type 3 is static and
        ' lock type 3 is optimistic, which allows rows to be added and updated.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, 3, 3)


        ' First row: the transit account on the withdrawal side of the first pair.
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = C_ContoTransitorio

        ' IdGruppo is derived from the account just set, so the account has to be assigned before
        ' this line.
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("eurodepositi").Value = 0
        If C_ValutaC <> 1001 Then

            rrcd4("importoprelievi").Value = grossbirr.Text
            rrcd4("europrelievi").Value = C_received
        Else
            rrcd4("importoprelievi").Value = 0
            rrcd4("europrelievi").Value = grossbirr.Text
        End If
        ' These four checks move a negative amount to the opposite column as a positive value. For
        ' example, importoprelievi of -200 becomes importodepositi of 200 with importoprelievi 0.
        ' Deposits are checked before withdrawals, so a value just moved into withdrawals is
        ' already positive and is not flipped back.
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If

        rrcd4("IdValuta").Value = C_ValutaC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = True
        rrcd4("Correzione").Value = 0
        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("numerotransazione").Value = Passaggio
        rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C

        ' Projects above 10000001 take their competence sede from the project lookup. Any other
        ' project uses the sede prepared at the start of the method.
        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = ValutaIdeale.F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If


        ' C_SedeAmm1 is not declared here, so it keeps its value after this call ends. It is
        ' filled from the competence sede only when it is empty, and every later first-pair row
        ' then reuses it.
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4("IdSedeCompetenza").Value
        On Error GoTo ERRORE
        rrcd4("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo ERRORE
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0

        ' For currency 1001, the local columns are made equal to the euro columns, so both carry
        ' the same figures.
        If rrcd4("IdValuta").Value = 1001 Then rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value : rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        ' Each side's reporting amount is its local amount multiplied by the rate
        ' F_TassoRendiconto returns for this row's currency, report date and project.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        ' IsoValuta comes from the project's reporting currency, not from the row's IdValuta.
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        ' TassoCambio stores the reciprocal of the reporting rate. For example, a rate of 0.02 is
        ' stored as 50.
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        ' Row one is committed before AddNew starts row two.
        rrcd4.Update()

        ' Second row: account gcd on the deposit side, with the same amounts as row one so the
        ' pair balances.
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = gcd

        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        ' IdValuta is set here before the amounts, but it holds the same value row one received
        ' later, so the rate lookups match.
        rrcd4("IdValuta").Value = C_ValutaC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = True
        rrcd4("Correzione").Value = 0

        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("europrelievi").Value = 0
        If C_ValutaC <> 1001 Then

            rrcd4("importodepositi").Value = grossbirr.Text
            rrcd4("eurodepositi").Value = C_received
        Else
            rrcd4("importodepositi").Value = 0
            rrcd4("eurodepositi").Value = grossbirr.Text
        End If
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If


        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("numerotransazione").Value = Passaggio
        rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C


        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = ValutaIdeale.F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        ' C_SedeAmm1 was normally filled by row one, so both rows of the pair share the same
        ' administrative sede.
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4("IdSedeCompetenza").Value
        rrcd4("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo ERRORE
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0


        If rrcd4("IdValuta").Value = 1001 Then rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value : rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        rrcd4.Update()
        ' The recordset is closed before P_AggiornaLoco runs for the first transaction number. If
        ' the second pair later fails, the first pair remains saved and refreshed.
        rrcd4.Close()
        Call P_AggiornaLoco(Passaggio, Sede_Passaggio)


        ' The recordset is reopened for the second pair. Passaggio switches to
        ' NumeroTransazioneGcS, while Sede_Passaggio stays the same.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, 3, 3)
        Passaggio = NumeroTransazioneGcS.Text
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        ' Third row: account gcd on the withdrawal side, in currency C_ValutaSC.
        rrcd4("idconto").Value = gcd

        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)


        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0


        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        If C_ValutaSC <> 1001 Then
            rrcd4("importoprelievi").Value = AmountInCurrency.Text
        Else
            rrcd4("importoprelievi").Value = 0
        End If

        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = NetTransferred.Text
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = True
        rrcd4("Correzione").Value = 0

        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("numerotransazione").Value = Passaggio
        ' The second pair is booked to C_ProgettoRendiconto and falls back to C_SedeC for its
        ' competence sede.
        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto


        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = ValutaIdeale.F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If
        On Error GoTo ERRORE
        ' C_SedeAmm is separate from C_SedeAmm1, so the two pairs can carry different
        ' administrative sedi. It is filled only when empty.
        If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4("IdSedeCompetenza").Value
        rrcd4("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo ERRORE
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        If rrcd4("IdValuta").Value = 1001 Then rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value : rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()


        ' Fourth row: the transit account receiving the deposit that balances row three.
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = C_ContoTransitorio

        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)


        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = True
        rrcd4("Correzione").Value = 0

        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        If C_ValutaSC <> 1001 Then
            rrcd4("importodepositi").Value = AmountInCurrency.Text
        Else
            rrcd4("importodepositi").Value = 0
        End If

        rrcd4("importoprelievi").Value = 0
        ' The euro deposit is C_received, the same net text row three withdrew, so the pair
        ' balances in euro.
        rrcd4("eurodepositi").Value = C_received
        rrcd4("europrelievi").Value = 0
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If


        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("numerotransazione").Value = Passaggio
        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto


        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = ValutaIdeale.F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If
        If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4("IdSedeCompetenza").Value
        rrcd4("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo ERRORE
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0


        If rrcd4("IdValuta").Value = 1001 Then rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value : rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        rrcd4.Update()
        rrcd4.Close()
        ' P_AggiornaLoco runs for the second transaction number after its recordset is closed.
        Call P_AggiornaLoco(Passaggio, Sede_Passaggio)
' The normal path falls through this label, shares the recordset cleanup and leaves before
' reaching the handler.
LABELERRORE:
        Call Close_rrcd()

        Exit Sub
ERRORE:
        ' The error number and description are copied first, because the cleanup calls below can
        ' reset Err before it is raised again.
        Dim nErrSede As Integer = Err.Number
        Dim sErrSede As String = Err.Description
        ' Only a row still being added or edited is cancelled, which discards a half-filled row.
        ' Rows that were already updated are kept.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        End If
        Call Close_rrcd()
        ' The error is raised again with its original number and description, so the caller sees
        ' the failure exactly as it occurred.
        Err.Raise(nErrSede, , sErrSede)

    End Sub

#End Region
End Class
