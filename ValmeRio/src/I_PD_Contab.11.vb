' Writes a set of linked double-entry rows to the partitadoppia table, using the date, amounts and
' bank charge typed into the I_PD_Fondi form, each row described as a currency change.
' F_AVCAggiorna_Lgg may first resolve the site for PD_ProgR and then gets a transaction number
' through AggiornaProgressivoPrimaNota. It adds one row on the account from F_ContoInvii carrying
' the net changed amount and one on PD_Conto carrying the euro amount. A third row goes on
' PD_ContoSpese only when a bank charge is entered. All rows share that number and the module
' values PD_ProgR, PD_SedeCom and PD_SedeAmm, and the number is finally passed to P_AggiornaLoco
' with the global site id.
Imports ADODB
Partial Module I_PD_Contab
    ''' <summary>
    ''' rrcd4 is opened here and closed at the end, so it must not already be open when this is
    ''' called. The connection cn and the form fields must be ready beforehand.
    ''' </summary>
    Public Sub F_AVCAggiorna_Lgg()
        Dim rr1 As ADODB.Recordset
        Dim rs As ADODB.Recordset

        Dim NumeroTransazione As Double



        rs = New ADODB.Recordset



        Dim bb As Object
        ' Only a PD_ProgR above 10000001 goes through Sede_progetto. bb carries it in as Object
        ' and PD_ProgR is reloaded from bb afterwards, so whatever bb holds after the call becomes
        ' the project on every row.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            bb = PD_ProgR
            PD_SedeCom = Sede_progetto(bb)
            PD_ProgR = bb
        End If
        ' The Resume Next setting is replaced at once by the CheckErr handler, which reports each
        ' error and then continues with the statement after the failing one.
        On Error Resume Next
        On Error GoTo CheckErr
        ' The value NumeroTransazione holds after this call is shown on the form and in the
        ' message box, and it is stamped on every row below, which is what ties the rows together.
        AggiornaProgressivoPrimaNota(NumeroTransazione)
        I_PD_Fondi.ACVNumerotransazione_S.Text = NumeroTransazione

        MsgBox(S_InfoRcdNr & NumeroTransazione)
        ' The idtransazione = 0 filter only serves to open an updatable keyset cursor with
        ' pessimistic locking. No fetched row is read, and the recordset is used just as the
        ' target of AddNew.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""

        '   diminuisco il rendiconto del conto mio
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.ACVIddate.Text
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("idcontatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        ' The net changed amount goes in as a deposit and a negative value is flipped to a
        ' withdrawal. For example, -250 gives europrelievi 250 and eurodepositi 0, and the second
        ' check then finds nothing negative.
        rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.ACVNettoCambiato.Text
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        ' The currency amounts are copied from the euro ones under IdValuta 1001, so both pairs
        ' hold the same numbers.
        rrcd4.Fields("IdValuta").Value = 1001
        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value


        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = [PD_SedeCom]
        ' PD_SedeAmm falls back to PD_SedeCom when empty, and the fallback stays in the module
        ' variable for the later rows and for later calls.
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = [PD_SedeAmm]

        On Error GoTo CheckErr

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        ' Report amounts are the currency amounts times the rate F_TassoRendiconto gives for the
        ' currency, report date and project, and TassoCambio stores the reciprocal. With a rate of
        ' 1.25, a deposit of 100 gives Darerendiconto 125 and TassoCambio 0.8.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' IsoValuta comes from the project's report currency through F_ValutaReport and
        ' F_ValutaIso, not from IdValuta.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Fields("Dividi").Value = 1
        ' Update saves this row before the next AddNew starts a fresh one on the same recordset.
        rrcd4.Update()


        'PER IL NOSTRO ATTIVO 'perche il contributo giriamo e nostro


        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.ACVIddate.Text
        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""

        '   diminuisco il rendiconto del conto mio
        rrcd4.Fields("idconto").Value = [PD_Conto]
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.ACVIddate.Text
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("idcontatto").Value = 0

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' Here the euro amount is entered as a withdrawal. The first sign check cannot fire
        ' because eurodepositi is zero, so only a negative amount is flipped; for example, -300
        ' becomes eurodepositi 300.
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.AVCAmountInEuro.Text
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = 1001
        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione
        ' This row gets the same transaction number, project and sites as the first row, so the
        ' two rows belong to one transaction.
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = [PD_SedeCom]
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = [PD_SedeAmm]

        On Error GoTo CheckErr

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()






pronto:
        ' The bank charge row is added only when IsNt finds ACVBankcharges filled in. Otherwise
        ' the transaction keeps just the two rows.
        If Not IsNt(I_PD_Fondi.ACVBankcharges.Text) Then
            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.ACVIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.ACVIddate.Text
            rrcd4.Fields("Description").Value = "Bank service charge to change currency"
            rrcd4.Fields("Ref_Nr").Value = ""

            '       diminuisco il rendiconto del conto mio
            rrcd4.Fields("idconto").Value = PD_ContoSpese
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idcontatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.ACVIddate.Text

            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            ' The charge is entered as a deposit on PD_ContoSpese, with the same sign flip as the
            ' first row.
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.ACVBankcharges.Text
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            rrcd4.Fields("IdValuta").Value = 1001

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            ' numerotransazione is first taken from the form text and then overwritten with
            ' NumeroTransazione, which is the value saved.
            rrcd4.Fields("numerotransazione").Value = I_PD_Fondi.ACVNumerotransazione_S.Text
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            ' Unlike the first two rows, idprogetto here is looked up from the expense account
            ' through Progetto_Collegato instead of being fixed at 10000001.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = [PD_SedeCom]
            If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = [PD_SedeAmm]

            On Error GoTo CheckErr

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

        End If


        ' Closing the recordset releases its pessimistic locks. The transaction number is then
        ' written back to the form and handed to P_AggiornaLoco together with the global site id.
        rrcd4.Close()
        I_PD_Fondi.ACVNumerotransazione_S.Text = NumeroTransazione


        P_AggiornaLoco(NumeroTransazione, Identificasede.Id_SedeGlobale)
        Exit Sub
' Every error routed here is shown in a message box and execution resumes after the failing
' statement. The procedure therefore does not stop at the error and may save partly filled rows.
CheckErr:

        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
