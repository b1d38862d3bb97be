Partial Module I_PD_Contab
    ''' <summary>
    ''' Posts a currency change as two ledger rows with one transaction number, both added through
    ''' rrcd4, which is opened once and closed after the second Update. The first row, on the
    ''' account from F_ContoTransfers, is the outgoing leg. The second row, on PD_ContoCp, carries
    ''' the same amounts as the incoming leg. P_AggiornaLoco then runs with the number and the
    ''' global site.
    ''' </summary>
    Public Sub AVCAggiorna_Lgg_C()
        ' Passed to AggiornaProgressivoPrimaNota before use; the value it then holds is shown, put
        ' in ACVNumerotransazione_C and written to both rows.
        Dim N_Progressivo As Double
        ' Only a set project above 10000001 gets its site looked up; for 10000001 itself, the
        ' idprogetto both rows carry, PD_SedeCom stays as it was.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            Dim SedeProgetto As Double
            Dim ProgettoObj As Object
            ' The project goes in as an Object and is copied back to PD_ProgR, so any change
            ' Sede_progetto makes to its argument reaches PD_ProgR.
            ProgettoObj = PD_ProgR
            SedeProgetto = Sede_progetto(ProgettoObj)
            PD_ProgR = ProgettoObj
            PD_SedeCom = SedeProgetto
        End If
        AggiornaProgressivoPrimaNota(N_Progressivo)
        ' The number is shown and placed in the form before any row is written.
        MsgBox(S_InfoRcdNr() & N_Progressivo)
        I_PD.ACVNumerotransazione_C.Text = N_Progressivo
        ' Until the handler is set below, any failure while opening or filling the first row is
        ' shown and stops the posting before that row is saved.
        On Error GoTo ERR_riga
        ' The query only opens an updatable keyset with pessimistic locking for AddNew; any rows
        ' it returns are not read.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.ACVIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD.ACVIddate.Text
        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        ' IdGruppo is derived from the account set just above, so these two lines must keep this
        ' order.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idcontatto").Value = 0
        rrcd4.Fields("DataReport").Value = I_PD.ACVIddate.Text

        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        ' The four amounts are zeroed first, so each one not set below is stored as 0.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        ' Outgoing leg: the ACVNettoCambiato value is a euro withdrawal and, for a currency other
        ' than 1001, the ACVGrossbirr value is a local withdrawal.
        rrcd4.Fields("europrelievi").Value = I_PD.ACVNettoCambiato.Text

        If PD_Val <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD.ACVGrossbirr.Text
        End If
        ' Each check moves a negative amount to the opposite column as a positive one; for
        ' example, importoprelievi -200 becomes importodepositi 200 with importoprelievi 0.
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
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = N_Progressivo
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        Id_Progetto = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        ' A blank administrative site takes the competence site; the value set here is reused for
        ' the second row.
        If IsNt(PD_SedeAmm) Then
            PD_SedeAmm = PD_SedeCom
        End If

        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        ' From here an error shows its message and execution continues with the next statement, so
        ' a failing field is left as it was and the row is still saved.
        On Error GoTo ERR_aggiorna
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local amounts copy the euro amounts; for example, europrelievi 100
        ' gives importoprelievi 100 and importodepositi 0.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Report amounts are the local amount times F_TassoRendiconto for the currency name,
        ' report date and reporting project. TassoCambio stores the reciprocal: a rate of 0.5 with
        ' importoprelievi 200 gives AvereRendiconto 100 and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        ' Only the first row's Update is routed to ERR_riga, so a failed save there cancels the
        ' pending row and closes the recordset.
        On Error GoTo ERR_riga
        rrcd4.Update()
        On Error GoTo ERR_aggiorna

        ' Second row on the same open recordset. It has the same date, currency, number, reporting
        ' project and sites as the first row.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.ACVIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD.ACVIddate.Text
        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoCp
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("idcontatto").Value = 0
        rrcd4.Fields("DataReport").Value = I_PD.ACVIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        ' This mirrors the first row with deposits instead of withdrawals. For currency 1001 the
        ' local deposit is replaced below by the euro amount.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD.ACVGrossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = I_PD.ACVNettoCambiato.Text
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
        rrcd4.Fields("numerotransazione").Value = N_Progressivo
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        Id_Progetto = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error GoTo ERR_aggiorna
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("Dividi").Value = 1
        ' This save is under ERR_aggiorna, so on failure the message is shown and Close and
        ' P_AggiornaLoco still run.
        rrcd4.Update()
        rrcd4.Close()
        ' P_AggiornaLoco runs once, after both rows, with the transaction number and the global
        ' site.
        P_AggiornaLoco(N_Progressivo, Id_SedeGlobale)
        Exit Sub
ERR_aggiorna:
        MsgBox(Err.Description)
        ' Execution continues after the errors routed here.
        Resume Next
ERR_riga:
        ' The error goes to AVCCommand1_Click, which shows it and saves no transfer for it.
        Dim ErrNum As Integer = Err.Number
        Dim ErrDesc As String = Err.Description
        ' The state check lets the handler run when Open itself failed. A pending AddNew is
        ' cancelled and the recordset closed, so rrcd4 is closed when the error leaves.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' The number and description are saved before the cleanup and raised again here, so the
        ' caller gets the original error.
        Err.Raise(ErrNum, , ErrDesc)
    End Sub

End Module
