' Records a currency change as two ledger rows in partitadoppia that share one transaction number.
' The first row is a withdrawal on the account from F_ContoTransfers and the second a matching
' deposit on PD_ContoCp, both built from the converted net amount and the gross amount on the
' I_PD_Fondi form. The code relies on module-level state: the rrcd4 recordset, the cn connection,
' and the PD_ values for project, currency, sites and account. The required order is: validate the
' input, take the transaction number, open the recordset, add and update each row in turn, close,
' then call P_AggiornaLoco.
Partial Module I_PD_Contab




    Public Sub F_AVCAggiorna_Lgg_C()
        ' non viene aggiornato nessun documento
        Dim Trans As Double
        ' Only reporting-project ids above 10000001 have their competence site looked up;
        ' otherwise PD_SedeCom keeps whatever value it already had.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)

        ' The check comes before a transaction number is taken, so non-numeric input uses no
        ' number and writes no row.
        If Not IsNumeric(I_PD_Fondi.ACVNettoCambiato.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        ' Trans starts at 0. Its value after this call is shown to the user and stamped on both
        ' rows.
        AggiornaProgressivoPrimaNota(Trans)

        MsgBox(S_InfoRcdNr() & Trans)
        I_PD_Fondi.ACVNumerotransazione_C.Text = CStr(Trans)
        On Error Resume Next
        TblOutput = "select * from partitadoppia where idtransazione =0"


        ' The recordset is opened keyset with pessimistic locking so that AddNew and Update can
        ' append rows. The rows matching the filter are never read.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()


        ' idprogetto is fixed at 10000001, while the project the rows report to goes into
        ' idprogettorendiconto.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idcontatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.ACVIddate.Text

        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' The first row is the outgoing side. For example, with a net of 100 and a gross of 5000
        ' in a currency other than 1001, europrelievi is 100 and importoprelievi is 5000.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.ACVNettoCambiato.Text
        If PD_Val <> 1001 Then rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.ACVGrossbirr.Text

        ' A negative amount is moved to the opposite column as a positive. For example,
        ' importoprelievi of -50 becomes importodepositi 50 and importoprelievi 0. The euro pair
        ' gets the same treatment below.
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
        rrcd4.Fields("numerotransazione").Value = Trans

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        Id_Progetto = PD_ProgR

        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        ' If PD_SedeAmm is empty, the competence site is used. The value is kept for the second
        ' row too.
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm



        ' From here on, a failing step shows its message and execution resumes at the next
        ' statement, so the row is still updated.
        On Error GoTo errore

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001, the local-currency columns take the euro amounts, so both column
        ' pairs hold equal values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Reporting amounts are the local amounts times the rate for this currency, date and
        ' reporting project. For example, 5000 at a rate of 0.02 gives 100.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        ' TassoCambio stores the reciprocal of the reporting rate. For example, a rate of 0.02
        ' gives 50.
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1



        ' Update commits the first row. The same recordset then takes the second row through a new
        ' AddNew.
        rrcd4.Update()

        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""

        ' The second row goes to PD_ContoCp, the counterpart of the transfers account used above.
        rrcd4.Fields("idconto").Value = PD_ContoCp
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idcontatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        ' This mirrors the first row: the gross becomes a deposit and the net a euro deposit, so
        ' the two rows sit on opposite sides for the same amounts.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.ACVGrossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.ACVNettoCambiato.Text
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
        rrcd4.Fields("numerotransazione").Value = Trans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        Id_Progetto = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        On Error GoTo errore

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' This is the same currency-1001 copy as for the first row, applied after the sign
        ' normalisation.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Reporting amounts and the rate are derived exactly as for the first row, so the two rows
        ' share one rate.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        ' The recordset is closed before P_AggiornaLoco runs with the same transaction number and
        ' site.
        rrcd4.Close()
        P_AggiornaLoco(Trans, Id_SedeGlobale)
        ' This exit keeps the normal path from falling into the error handler.
        Exit Sub
errore:
        MsgBox(Err.Description)
        ' Resume Next returns to the statement after the one that failed, so one failing field
        ' does not stop the remaining steps.
        Resume Next

    End Sub


End Module
