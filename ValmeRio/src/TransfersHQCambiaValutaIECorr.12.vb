' Posts a transfer between two currencies as two balanced pairs of double-entry rows in
' partitadoppia. Aggiorna_Lgg_Sede reads a cash account from TabellaContiUtiliTransfersHq and a
' second account from F_ContoPrestitiAProgetti. It writes the first pair under the number in
' NumeroTransazioneGcC, with currency C_ValutaC and report project C_progetto_Crendiconto_C. It
' writes the second pair under NumeroTransazioneGcS, with currency C_ValutaSC and report project
' C_ProgettoRendiconto, and calls P_AggiornaLoco after each pair. Amounts come from the form's
' text boxes and from C_received, seat fields come from the shared C_Sede variables, and each
' row's report columns are derived through F_TassoRendiconto.
Partial Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form
    Private Sub Aggiorna_Lgg_Sede()
        ' Nothing is posted when both pairs would go to the same report project.
        If C_progetto_Crendiconto_C = C_ProgettoRendiconto Then Exit Sub
        ' From here a failing statement shows its message and stops the posting. If the query
        ' returns no row, the read fails and nothing is posted.
        On Error GoTo ERR1
        ' Row id 1 supplies Cassa2, the cash account used by the second row of the first pair and
        ' the first row of the second pair; IDConto1 is read but not used here.
        rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim Cassa2 As Double

        Cassa2 = rrcd0!Idconto
        rrcd0.Close()

        Dim IdContoDare As Double
        ' IdContoDare is the opposite side of Cassa2: it takes the withdrawal in the first pair
        ' and the deposit in the second.
        IdContoDare = F_ContoPrestitiAProgetti()

        ' Ids of 10000000 or lower are not looked up, so C_SedeCompetenza_C keeps its earlier
        ' value, and rows whose project is 10000001 or lower fall back to it.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000000 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If

        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000000 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If

        ' C_received feeds the euro columns of the first pair (outside currency 1001) and of the
        ' fourth row, while the third row reads NetTransferred.Text directly, so both sides carry
        ' the same net figure.
        C_received = NetTransferred.Text
        ' A non-numeric rate ends the call with no row written and no message, but C_received and
        ' the seat variables have already been set.
        If IsNumeric(ExchangeRate_C.Text) = False Then Exit Sub

        Dim NumeroTransazione_C As Double
        NumeroTransazione_C = NumeroTransazioneGcC.Text

        Dim LggSede As Double
        ' LggSede is stamped on all four rows and passed to P_AggiornaLoco for both transaction
        ' numbers.
        LggSede = Sede_Passaggio

        ' The recordset is used only to append rows through AddNew and is closed after each pair.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!Idconto = IdContoDare
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!Idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        rrcd4!importodepositi = 0
        rrcd4!importoPrelievi = 0
        ' Example outside currency 1001: Grossbirr 1000 and C_received 20 give importoprelievi
        ' 1000 and europrelievi 20. For 1001 the local column stays zero and the gross amount goes
        ' to the euro column.
        If C_ValutaC <> 1001 Then
            rrcd4!importoprelievi = Grossbirr.Text
            rrcd4!europrelievi = C_received
        Else
            rrcd4!importoprelievi = 0
            rrcd4!europrelievi = Grossbirr.Text
        End If


        ' These four checks keep every amount non-negative by moving a negative value to the
        ' opposite side; for example, importoprelievi = -500 becomes importodepositi = 500 and
        ' importoprelievi = 0. Deposits are checked before withdrawals, so a value just moved into
        ' withdrawals is already positive and is not flipped back.
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        rrcd4!IdValuta = C_ValutaC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!definito = True
        rrcd4!Correzione = False

        rrcd4!idsede = LggSede
        rrcd4!NumeroTransazione = NumeroTransazione_C
        rrcd4!idprogettorendiconto = C_progetto_Crendiconto_C
        ' Projects above 10000001 get their own seat from F_SedeProgetto; others use the seat
        ' resolved at the start of the call.
        If rrcd4!idprogettorendiconto > 10000001 Then
            rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!idprogettorendiconto)
        Else
            rrcd4!IdSedeCompetenza = C_SedeCompetenza_C
        End If
        ' C_SedeAmm1 is filled from this row only when IsNothing.IsNt is true for it and is not
        ' reset here, so the second row and later calls reuse the same value.
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4!IdSedeCompetenza
        On Error GoTo ERR1
        rrcd4!idSedeAmm = C_SedeAmm1
        On Error GoTo ERR1
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        ' For currency 1001 the local columns become copies of the euro columns, so a gross amount
        ' of 1000 appears as 1000 in both.
        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi : rrcd4!importoprelievi = rrcd4!europrelievi

        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        ' Reporting amount = local amount × rate. For example, 1000 × 0.02 = 20, and TassoCambio
        ' is stored as 1 / 0.02 = 50. A zero rate makes the division fail, and the posting then
        ' stops with a message.
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        ' IsoValuta follows the report project through F_ValutaReport, not the row's own IdValuta.
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        ' Update saves the row at once, and the error handler does not remove it, so if a later
        ' row fails, the rows saved before it stay posted.
        rrcd4.Update()

        ' The second row mirrors the first on Cassa2 with the same amounts on the deposit side, so
        ' the pair balances.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!Idconto = Cassa2
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!Idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0

        rrcd4!IdValuta = C_ValutaC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!definito = True
        rrcd4!Correzione = False
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        If C_ValutaC <> 1001 Then
            rrcd4!importodepositi = Grossbirr.Text
            rrcd4!eurodepositi = C_received
        Else
            rrcd4!importodepositi = 0
            rrcd4!eurodepositi = Grossbirr.Text
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If

        rrcd4!idsede = LggSede
        rrcd4!NumeroTransazione = NumeroTransazione_C
        rrcd4!idprogettorendiconto = C_progetto_Crendiconto_C
        If rrcd4!idprogettorendiconto > 10000001 Then
            rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!idprogettorendiconto)
        Else
            rrcd4!IdSedeCompetenza = C_SedeCompetenza_C
        End If
        ' C_SedeAmm1 is normally already set by the first row, so both rows of the pair carry the
        ' same administrative seat.
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4!IdSedeCompetenza
        rrcd4!idSedeAmm = C_SedeAmm1
        On Error GoTo ERR1
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi : rrcd4!importoprelievi = rrcd4!europrelievi
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()
        ' The recordset is closed before P_AggiornaLoco runs for the first transaction number and
        ' is reopened for the second pair.
        rrcd4.Close()
        P_AggiornaLoco(NumeroTransazione_C, LggSede)

        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' From here the rows carry the second transaction number and use C_ValutaSC,
        ' C_ProgettoRendiconto, C_SedeC and C_SedeAmm in place of the first pair's values.
        NumeroTransazione_C = NumeroTransazioneGcS.Text

        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!Idconto = Cassa2
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!Idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0

        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        ' In the third row, a withdrawal from Cassa2, the local amount comes from AmountInCurrency
        ' (zero for currency 1001) and the euro withdrawal is NetTransferred for any currency. For
        ' example, 5000 and 20 give importoprelievi 5000 and europrelievi 20, and with 1001 the
        ' later copy makes both 20.
        If C_ValutaSC <> 1001 Then
            rrcd4!importoprelievi = AmountInCurrency.Text
        Else
            rrcd4!importoprelievi = 0
        End If
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = NetTransferred.Text
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        rrcd4!IdValuta = C_ValutaSC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!definito = True
        rrcd4!Correzione = False

        rrcd4!idsede = LggSede
        rrcd4!NumeroTransazione = NumeroTransazione_C
        rrcd4!idprogettorendiconto = C_ProgettoRendiconto
        If rrcd4!idprogettorendiconto > 10000001 Then
            rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!idprogettorendiconto)
        Else
            ' C_SedeC is the seat resolved at the start of the call for C_ProgettoRendiconto; it
            ' is left unchanged when that project is 10000000 or lower.
            rrcd4!IdSedeCompetenza = C_SedeC
        End If
        On Error GoTo ERR1
        ' C_SedeAmm is filled only when empty and is kept separate from C_SedeAmm1, so the two
        ' pairs can carry different administrative seats.
        If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4!IdSedeCompetenza
        rrcd4!idSedeAmm = C_SedeAmm
        On Error GoTo ERR1
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0


        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi : rrcd4!importoprelievi = rrcd4!europrelievi

        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()

        ' The fourth row balances the third on IdContoDare: its local deposit is AmountInCurrency
        ' and its euro deposit is C_received, which holds the same NetTransferred text as the
        ' third row's euro withdrawal.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!Idconto = IdContoDare
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!Idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0

        rrcd4!IdValuta = C_ValutaSC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!definito = True
        rrcd4!Correzione = False
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        If C_ValutaSC <> 1001 Then
            rrcd4!importodepositi = AmountInCurrency.Text
        Else
            rrcd4!importodepositi = 0
        End If
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = C_received
        rrcd4!europrelievi = 0
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        rrcd4!idsede = LggSede
        rrcd4!NumeroTransazione = NumeroTransazione_C
        rrcd4!idprogettorendiconto = C_ProgettoRendiconto
        If rrcd4!idprogettorendiconto > 10000001 Then
            rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!idprogettorendiconto)
        Else
            rrcd4!IdSedeCompetenza = C_SedeC
        End If
        ' C_SedeAmm is normally already set by the third row, so this row reuses it.
        If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4!IdSedeCompetenza
        rrcd4!idSedeAmm = C_SedeAmm
        On Error GoTo ERR1
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi : rrcd4!importoprelievi = rrcd4!europrelievi
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()
        rrcd4.Close()
        ' P_AggiornaLoco then runs for the second transaction number with the same seat.
        P_AggiornaLoco(NumeroTransazione_C, LggSede)


' The normal path and the error path both end here, so Close_rrcd runs after a completed posting
' or a failure; the early Exit Sub statements above skip it.
XT:
        Close_rrcd()
        Exit Sub
' Resume XT clears the error state before the cleanup, so the caller never receives the error; it
' only sees the message box.
ERR1:
        MsgBox(Err.Description)
        Resume XT
    End Sub
End Class
