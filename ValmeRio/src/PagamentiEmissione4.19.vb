' Posts one payment, read from the current row of rrcdPag, as a balanced double-entry record in
' partitadoppia, then links its entry number in partitadoppiaCollegate. LggRegistra takes an entry
' number into iii and builds a description and a reference string. Inside one connection
' transaction it appends two rows: a deposit on the account idContoD and a withdrawal on the bank
' account. A payment whose Idvaluta exceeds 1001 gets two more rows through the account from
' F_ContoTransfers. After the commit it calls P_AggiornaLoco and writes the link row, outside the
' transaction; the shared recordsets rrcd4 and rrcd1 are opened here and closed on both the
' success and error paths.
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Friend Class PagamentiEmissione4
    Inherits Form

    Private Sub LggRegistra()
        ' A failing statement shows its message, the rows of this entry are rolled back and the
        ' procedure stops.
        On Error GoTo errorHandler
        ' Id_SedeGlobale is filled on demand by IdSedeGlobal when IsNothing.IsNt reports it empty;
        ' every row, the reference string and the link lookup below use it.
        If IsNothing.IsNt(Id_SedeGlobale) Then
            IdSedeGlobal()
        End If
        ' The entry number in iii after this call is shared by all rows of this entry, the
        ' reference string and the link row; NrInizio keeps the first number of a run and NrNrFine
        ' the latest, so together they span every entry registered while NrInizio stays set.
        AggiornaProgressivoPrimaNota(iii)
        NrLggPag = iii
        If IsNothing.IsNt(NrInizio) Then
            NrInizio = iii
        End If
        NrNrFine = iii
        Dim IdProgettoInterno As Double
        IdProgettoInterno = rrcdPag!idprogettorendiconto
        Dim Idsede As Double
        Idsede = Sede_progetto(IdProgettoInterno)
        ' This project id replaces the project's own site with the global one; the bank row below
        ' uses the same id as its idprogetto.
        If IdProgettoInterno = 10000001 Then Idsede = Id_SedeGlobale
        Dim descrizione As String
        Dim idfornitore As Double
        descrizione = rrcdPag!Description
        idfornitore = rrcdPag!idfornitore
        ' An empty description becomes "Pag.Fatt." followed by the supplier's name from F_NomeAn,
        ' cut to 60 characters.
        If IsNothing.IsNt(descrizione) Then
            descrizione = "Pag.Fatt."
            descrizione = descrizione & F_NomeAn(idfornitore)
            descrizione = Strings.Left(descrizione, 60)
        End If
        Dim Ref_Nr As String
        Ref_Nr = ""
        ' Reference layout: supplier id at width 10, year at 4, month and day at 2 each, entry
        ' number at 10 and site at 3. RSet pads with spaces on the left, so month 3 becomes " 3",
        ' not "03".
        Ref_Nr = FormatIntZero(rrcdPag!idfornitore, 10, "0")
        Ref_Nr = Ref_Nr + RSet(CStr(Year(rrcdPag!DataPresentazione)), 4)
        Ref_Nr = Ref_Nr + RSet(CStr(Month(rrcdPag!DataPresentazione)), 2)
        Ref_Nr = Ref_Nr & RSet(CStr(Day(rrcdPag!DataPresentazione)), 2)
        Ref_Nr = Ref_Nr + FormatIntZero(iii, 10, "0")
        Ref_Nr = Ref_Nr + FormatIntZero(Id_SedeGlobale, 3, "0")
        PGRefNr = Ref_Nr
        Dim RefNR1 As String
        RefNR1 = PGRefNr
        ' Dare goes to the euro columns and avere, the amount in the payment currency, to the
        ' importo columns; the DareT and avereT copies are what every row reads.
        Dim Dare As Decimal
        Dare = rrcdPag!ImportoPagamento
        Dim DareT As Decimal
        DareT = Dare
        Dim avere As Decimal
        avere = rrcdPag!ImportoPagamentoVal
        Dim avereT As Decimal
        avereT = avere
        Dim inTrans As Boolean
        ' From here until CommitTrans all rows belong to one transaction; inTrans tells the error
        ' handler whether a rollback is still due.
        cn.BeginTrans()
        inTrans = True
        ' Opened with a keyset cursor and pessimistic lock only as a target for AddNew; no row it
        ' returns is read.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, adOpenKeyset, adLockPessimistic)
        rrcd4.AddNew()
        rrcd4!DataTransazione = rrcdPag!DataPresentazione
        rrcd4!DataFattura = rrcdPag!DataPresentazione
        rrcd4!DataReport = rrcdPag!DataPresentazione
        rrcd4!NumerofatturaAcquisto = ""
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!IdProgettoRendiconto = rrcdPag!IdProgettoRendiconto
        rrcd4!IdSedeCompetenza = Idsede
        rrcd4!IdSedeAmm = Id_SedeGlobale
        rrcd4!numerotransazione = iii
        Dim idcontof As Double
        Dim idContoD As Double
        idcontof = rrcdPag!idcontof
        idContoD = rrcdPag!idContoD
        Dim idvaluta As String
        Dim idMonetalocale As Double
        idMonetalocale = F_ValutaReport(IdProgettoInterno)
        idvaluta = F_ValutaIso(idMonetalocale)
        Dim stIdvaluta As String
        stIdvaluta = StringaValuta(rrcdPag!idvaluta)
        Dim tifert As Double
        ' tifert is the reporting rate for the payment currency at the date typed in TextBox2; a
        ' text that CDate cannot read fails here, before the transaction starts. Each row
        ' multiplies its importo columns by the rate and stores its inverse as tassocambio.
        tifert = F_TassoRendiconto(stIdvaluta, CDate(TextBox2.Text), IdProgettoInterno)
        '*******************
        '       contof
        '*******************
        rrcd4!idContatto = 0
        ' First row: the account idContoD takes the amounts on the deposit side.
        rrcd4!idConto = idContoD
        rrcd4!IdGruppo = Conto_Collegato(idContoD)
        rrcd4!idprogetto = Progetto_Collegato(idContoD)
        rrcd4!idPagamento = 0
        rrcd4!Idvaluta = rrcdPag!Idvaluta
        rrcd4!Description = descrizione
        rrcd4!Ref_Nr = RefNR1
        rrcd4!NrPr = ""
        rrcd4!Quantita = 0
        rrcd4!IdProgettoAdmin = 0
        rrcd4!importodepositi = avereT
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = DareT
        rrcd4!europrelievi = 0
        ' Sign normalisation moves a negative amount to the opposite column as a positive one. For
        ' example DareT = -50 leaves eurodepositi at 0 and europrelievi at 50; the europrelievi
        ' check has already run, so the value is not flipped back. The same four checks repeat in
        ' every row.
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If

        rrcd4!Spunta = 0
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        ' For currency 1001 the importo columns are overwritten with the euro columns, so both
        ' pairs match and the rate is applied to the euro amounts.
        If rrcd4!Idvaluta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' Example: importodepositi 200 with tifert 0.5 gives DareRendiconto 100, AvereRendiconto 0
        ' and tassocambio 2.
        rrcd4!DareRendiconto = rrcd4!importodepositi * tifert
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * tifert
        rrcd4!IsoValuta = idvaluta
        rrcd4!tassocambio = 1 / tifert
        rrcd4.Update()
        '*********************************
        '       linea2
        '*********************************
        rrcd4.AddNew()
        rrcd4!DataTransazione = rrcdPag!DataPresentazione
        rrcd4!DataFattura = rrcdPag!DataPresentazione
        rrcd4!DataReport = rrcdPag!DataPresentazione
        rrcd4!NumerofatturaAcquisto = ""
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!IdProgettoRendiconto = rrcdPag!IdProgettoRendiconto
        rrcd4!IdSedeCompetenza = Idsede
        rrcd4!IdSedeAmm = Id_SedeGlobale
        rrcd4!numerotransazione = iii
        rrcd4!idContatto = 0
        ' Second row: the bank account takes the same amounts on the withdrawal side, balancing
        ' the first row.
        rrcd4!idConto = rrcdPag!idBanca
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idConto)
        rrcd4!idprogetto = 10000001
        rrcd4!idPagamento = 0
        rrcd4!Idvaluta = rrcdPag!Idvaluta
        rrcd4!Description = descrizione
        rrcd4!Ref_Nr = RefNR1
        rrcd4!NrPr = ""
        rrcd4!Quantita = 0
        rrcd4!IdProgettoAdmin = 0
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = avereT
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = DareT
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If

        rrcd4!Spunta = 0
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        If rrcd4!Idvaluta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        rrcd4!DareRendiconto = rrcd4!importodepositi * tifert
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * tifert
        rrcd4!IsoValuta = idvaluta
        rrcd4!tassocambio = 1 / tifert
        rrcd4.Update()
        ' The test reads the row just saved, whose Idvaluta was copied from rrcdPag; only payments
        ' with Idvaluta above 1001 get the pair of rows below.
        If rrcd4!Idvaluta > 1001 Then
            '*********************************
            '       ponte1
            '*********************************
            rrcd4.AddNew()
            rrcd4!DataTransazione = rrcdPag!DataPresentazione
            rrcd4!DataFattura = rrcdPag!DataPresentazione
            rrcd4!DataReport = rrcdPag!DataPresentazione
            rrcd4!NumerofatturaAcquisto = ""
            rrcd4!idsede = Id_SedeGlobale
            rrcd4!IdProgettoRendiconto = rrcdPag!IdProgettoRendiconto
            rrcd4!IdSedeCompetenza = Idsede
            rrcd4!IdSedeAmm = Id_SedeGlobale
            rrcd4!numerotransazione = iii
            rrcd4!idContatto = 0
            ' Third row: the account from F_ContoTransfers takes the deposit side with the same
            ' amounts as the first row.
            rrcd4!idConto = F_ContoTransfers()
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idConto)
            rrcd4!idprogetto = Progetto_Collegato(rrcd4!idConto)
            rrcd4!idPagamento = 0
            rrcd4!Idvaluta = rrcdPag!Idvaluta
            rrcd4!Description = descrizione
            rrcd4!Ref_Nr = RefNR1
            rrcd4!NrPr = ""
            rrcd4!Quantita = 0
            rrcd4!IdProgettoAdmin = 0
            rrcd4!importodepositi = avereT
            rrcd4!importoprelievi = 0
            rrcd4!eurodepositi = DareT
            rrcd4!europrelievi = 0
            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = rrcd4!europrelievi * -1
                rrcd4!europrelievi = 0
            End If
            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = rrcd4!eurodepositi * -1
                rrcd4!eurodepositi = 0
            End If
            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = rrcd4!importoprelievi * -1
                rrcd4!importoprelievi = 0
            End If
            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = rrcd4!importodepositi * -1
                rrcd4!importodepositi = 0
            End If

            rrcd4!Spunta = 0
            rrcd4!Definito = True
            rrcd4!Correzione = 0
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0

            If rrcd4!Idvaluta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            rrcd4!DareRendiconto = rrcd4!importodepositi * tifert
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * tifert
            rrcd4!IsoValuta = idvaluta
            rrcd4!tassocambio = 1 / tifert
            rrcd4.Update()
            '*********************************
            '       CONTRO-ponte1
            '*********************************
            rrcd4.AddNew()
            rrcd4!DataTransazione = rrcdPag!DataPresentazione
            rrcd4!DataFattura = rrcdPag!DataPresentazione
            rrcd4!DataReport = rrcdPag!DataPresentazione
            rrcd4!NumerofatturaAcquisto = ""
            rrcd4!idsede = Id_SedeGlobale
            rrcd4!IdProgettoRendiconto = rrcdPag!IdProgettoRendiconto
            rrcd4!IdSedeCompetenza = Idsede
            rrcd4!IdSedeAmm = Id_SedeGlobale
            rrcd4!numerotransazione = iii
            rrcd4!idContatto = 0
            ' Fourth row: idContoD takes the withdrawal side, so the four rows hold two deposits
            ' and two withdrawals of equal amounts and still balance.
            rrcd4!idConto = idContoD
            rrcd4!IdGruppo = Conto_Collegato(idContoD)
            rrcd4!idprogetto = Progetto_Collegato(idContoD)
            rrcd4!idPagamento = 0
            rrcd4!Idvaluta = rrcdPag!Idvaluta
            rrcd4!Description = descrizione
            rrcd4!Ref_Nr = RefNR1
            rrcd4!NrPr = ""
            rrcd4!Quantita = 0
            rrcd4!IdProgettoAdmin = 0
            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = avereT
            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = DareT
            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = rrcd4!europrelievi * -1
                rrcd4!europrelievi = 0
            End If
            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = rrcd4!eurodepositi * -1
                rrcd4!eurodepositi = 0
            End If
            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = rrcd4!importoprelievi * -1
                rrcd4!importoprelievi = 0
            End If
            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = rrcd4!importodepositi * -1
                rrcd4!importodepositi = 0
            End If

            rrcd4!Spunta = 0
            rrcd4!Definito = True
            rrcd4!Correzione = 0
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0

            If rrcd4!Idvaluta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            rrcd4!DareRendiconto = rrcd4!importodepositi * tifert
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * tifert
            rrcd4!IsoValuta = idvaluta
            rrcd4!tassocambio = 1 / tifert
            rrcd4.Update()

        End If
        rrcd4.Close()
        ' Rows are committed only after all of them are written; inTrans is cleared so that a
        ' later error in P_AggiornaLoco or in the link row does not attempt a rollback.
        cn.CommitTrans()
        inTrans = False
        P_AggiornaLoco(iii, Id_SedeGlobale)
        With rrcd1
            ' Looks up the link row for this entry number and site; when none exists a new one is
            ' added and tagged with the site and the form name.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where (numerotransazione = " & iii
            sql = sql & vbCrLf & ") and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, adOpenKeyset, adLockPessimistic)
            If .EOF = True Then
                .AddNew()
                !idsede = Id_SedeGlobale
                !Form = "TransfersALocoCorrezione"
            End If
            !numerotransazione = 0
            !NumeroTransazione1 = 0
            !NumeroTransazione2 = 0
            !NumeroTransazione3 = 0

            !numerotransazione = iii
            ' All four numbers are zeroed before numerotransazione is set back to iii, so an
            ' existing link row loses any values it held in NumeroTransazione1 to
            ' NumeroTransazione3.
            .Update()
            .Close()
        End With
        Me.Cursor = Cursors.Default
        Exit Sub
errorHandler:
        MsgBox(Err.Description)
        ' sql holds the last query text built; for a failure before the link lookup it is whatever
        ' earlier code left in the shared variable.
        SalvaInTxtComando(sql)
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' A pending AddNew is cancelled before Close so the half-filled row is not written;
            ' the rollback then removes the rows of this entry already updated.
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If inTrans Then
            inTrans = False
            cn.RollbackTrans()
        End If
        ' rrcd1 is opened only after the commit, so a failure there keeps the committed rows and
        ' discards only the pending link edit.
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Me.Cursor = Cursors.Default
        Exit Sub

    End Sub

End Class
