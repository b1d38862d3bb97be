' Books the balances of two accounts, as of a cutoff date, into pairs of offsetting rows in
' partitadoppia. A single Sub does this in two passes. Each pass sums one account's net euro and
' foreign-currency balance before the cutoff, then adds two rows under one transaction number: a
' first leg carrying that balance and a counter-entry on the F_ContoInvii account carrying its
' mirror. The passes share the recordsets rrcd1 and rrcd4, the sql string and DValuta, none
' declared in this Sub, so each recordset has to be closed before it is opened again.
Partial Module GestioneBilanci

    ''' <summary>
    ''' The sums cover only rows dated strictly before data, while every new row is stamped with
    ''' DataReg, so the cutoff and the booking date can differ. C_Sede is used only when C_Progetto
    ''' is 10000001; for any other project the sede comes from Sede_progetto. The ByRef parameters
    ''' are only read here, never assigned.
    ''' </summary>
    Public Sub Aggiorna_Lgg_Trasf(ByRef C_Progetto As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, Optional ByRef C_Sede As Double = 0)
        Dim conti As Double
        ' Passed to AggiornaProgressivoPrimaNotaserie before each pair and then written into both
        ' rows of that pair, so the two legs of a pair share one numerotransazione.
        Dim numTrans As Double
        Dim idValuta As Integer

        ' Both sums are net figures: euro deposits minus withdrawals, and foreign-currency debit
        ' minus credit. With no matching rows, SQL SUM gives NULL, so the IsNt checks below leave
        ' conti and DValuta at 0.
        sql = "select sum(Eurodepositi-europrelievi) as Importo, sum(DValuta-AValuta) as DValuta"
        sql = sql & vbCrLf & " from partitadoppia"
        ' The F_ContoInvii account is the one whose balance the first pair books, and it also
        ' receives the counter-entry of both pairs.
        sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & C_Progetto
        ' Project 10000001 is the only project whose sum is narrowed to one sede competenza; for
        ' any other project, rows of every sede are added together.
        If C_Progetto = 10000001 Then
            sql = sql & vbCrLf & " and  idsedecompetenza  = " & C_Sede
        End If
        ' The comparison is strict, so rows dated exactly on data are left out of the balance.
        sql = sql & vbCrLf & " and datatransazione < " & ModuliUniversali.MinoreStringaData(data)

        ' Reset before the read so that an empty result books zero instead of a value from an
        ' earlier call; this matters for DValuta, which lives outside this Sub and keeps its value
        ' between calls.
        conti = 0
        DValuta = 0
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("importo").Value) Then conti = .Fields("importo").Value
                If Not IsNt(.Fields("DValuta").Value) Then DValuta = .Fields("DValuta").Value
            End If
            .Close()
        End With

        ' When this jump is not taken, the first pair is written whatever conti holds, including
        ' 0. Taking it goes straight to the second pass at UIT_Aggiorna_Lgg_Trasf.
        If IsNt(conti) Then GoTo UIT_Aggiorna_Lgg_Trasf

        ' The filter only serves to open an updatable keyset on partitadoppia for AddNew; any rows
        ' it returns are never read.
        sql = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Both legs of each pair take this value, so the IdValuta = 1001 tests further down hold
        ' for every row written here, and the importo columns end up copying the euro columns.
        idValuta = 1001
        AggiornaProgressivoPrimaNotaserie(numTrans)
        rrcd4.AddNew()
        ' Every row gets idprogetto 10000001. The caller's project goes only into
        ' idprogettorendiconto, which is also the column the sums filter on.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        ' Same rule as the query filter: for project 10000001 the caller's sede is used, otherwise
        ' Sede_progetto is looked up once for each column.
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else

            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = idValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numTrans

        ' These zeroes give the sign checks below a defined value for the columns this leg leaves
        ' empty. eurodepositi and DValuta are overwritten just after.
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        ' The first leg records the summed balance as a euro deposit and a currency debit. The
        ' checks that follow move any negative amount to the opposite column with its sign
        ' flipped, so stored amounts are not negative. Example: conti = -250 ends as europrelievi
        ' 250 and eurodepositi 0.
        rrcd4.Fields("eurodepositi").Value = conti
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("DValuta").Value = DValuta
        ' In this leg AValuta was just set to 0, so this check changes nothing; only the DValuta
        ' check below can swap.
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * -1
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * -1
            rrcd4.Fields("DValuta").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        ' The first leg goes on the F_ContoTransfers account. Conto_Collegato derives the group
        ' from whichever account is already set, so idconto has to be assigned before IdGruppo.
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        ' From here to the end of the Sub, any failing statement is skipped and execution
        ' continues with the next one, except a failed update of this first leg: it runs with
        ' rrcd4.Update, as Cn_rrcd1Update swallows its own errors, and its error is passed to
        ' the caller. This also covers the other updates and the second pair, whose first leg is
        ' handled the same way.
        On Error Resume Next
        ' This copy runs after the sign checks, so the importo columns get the already
        ' non-negative euro values. The importo checks above ran while both importo columns were
        ' still 0.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' The currency code is derived from the reporting currency of the row's project, and
            ' the exchange rate is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then
            ' Number and description are saved first because CancelUpdate and Close run under
            ' Resume Next and could change Err before it is raised again.
            Dim errNumero As Integer = Err.Number
            Dim errDescrizione As String = Err.Description
            ' Cancelling the pending AddNew and closing rrcd4 leaves the shared recordset closed,
            ' so a later Open on it does not fail because it is still open.
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
            ' Resume Next is switched off so that the raised error leaves the Sub and reaches the
            ' caller. As a result, no counter-entry is written for a first leg that was not saved.
            On Error GoTo 0
            Err.Raise(errNumero, , errDescrizione)
        End If

        ' The counter-entry reuses the open recordset and the same numTrans, DataReg and
        ' description, with the amounts mirrored. Example: conti 1000 and DValuta -40 give a first
        ' leg with eurodepositi 1000 and AValuta 40, and this leg with europrelievi 1000 and
        ' DValuta 40, so the two legs balance.
        rrcd4.AddNew()
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else

            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = idValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numTrans

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' Here conti goes into the withdrawal column and DValuta into the credit column, the
        ' reverse of the first leg, and the same sign checks then apply.
        rrcd4.Fields("europrelievi").Value = conti
        rrcd4.Fields("AValuta").Value = DValuta
        rrcd4.Fields("DValuta").Value = 0
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * -1
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * -1
            rrcd4.Fields("DValuta").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        ' Both pairs post their counter-entry to this same account, the one whose balance the
        ' first pass sums.
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        On Error Resume Next
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rrcd1Update(rrcd4)
        ' Closing is required before rrcd4 is opened again for the second pair.
        rrcd4.Close()
        UIT_Aggiorna_Lgg_Trasf:
        ' Both paths arrive here: after the first pair is written, or by the jump that skips it.
        ' Resetting again keeps the first pass's sums out of the second pass.
        conti = 0
        DValuta = 0
        sql = "select sum(Eurodepositi-europrelievi) as Importo , sum(DValuta-AValuta) as DValuta"
        sql = sql & vbCrLf & " from partitadoppia"
        ' The second pass sums the F_ContoTransfersDaLoco account under the same project, sede and
        ' cutoff filters as the first pass.
        sql = sql & vbCrLf & " where (idconto = " & F_ContoTransfersDaLoco() & ")"
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & C_Progetto
        If C_Progetto = 10000001 Then
            sql = sql & vbCrLf & " and  idsedecompetenza  = " & C_Sede
        End If
        sql = sql & vbCrLf & " and datatransazione < " & ModuliUniversali.MinoreStringaData(data)
        ' Whether errors here are skipped depends on the path taken. After a written first pair,
        ' On Error Resume Next is still active; after the jump at the first check it was never
        ' set.
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("importo").Value) Then conti = .Fields("importo").Value
                If Not IsNt(.Fields("DValuta").Value) Then DValuta = .Fields("DValuta").Value
            End If
            .Close()
        End With

        ' As in the first pass, a taken jump leaves the Sub without writing a second pair.
        If IsNt(conti) Then GoTo uscita3

        sql = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        idValuta = 1001
        ' Called again, so the second pair carries whatever number this call leaves, not the first
        ' pair's number.
        AggiornaProgressivoPrimaNotaserie(numTrans)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else

            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = idValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numTrans
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        ' The first leg of this pair puts the balance, as a deposit, on the same account it was
        ' summed from. The counter-entry below takes it as a withdrawal from F_ContoInvii.
        rrcd4.Fields("eurodepositi").Value = conti
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("DValuta").Value = DValuta
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * -1
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * -1
            rrcd4.Fields("DValuta").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        ' idconto is set before IdGruppo because Conto_Collegato derives the group from it.
        rrcd4.Fields("idconto").Value = F_ContoTransfersDaLoco()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        On Error Resume Next
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With

        ' As in the first pair, a failed first leg stops before its counter-entry.
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then
            Dim errNumero2 As Integer = Err.Number
            Dim errDescrizione2 As String = Err.Description
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
            On Error GoTo 0
            Err.Raise(errNumero2, , errDescrizione2)
        End If

        ' This is the mirror leg, built exactly as in the first pair: same shared fields, conti as
        ' a withdrawal, DValuta as a credit, and the same sign swaps.
        rrcd4.AddNew()
        If C_Progetto = 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = C_Sede
            rrcd4.Fields("IdSedeAmm").Value = C_Sede
        Else

            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        End If
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        rrcd4.Fields("dataTransazione").Value = DataReg
        rrcd4.Fields("dataFattura").Value = DataReg
        rrcd4.Fields("DataReport").Value = DataReg
        rrcd4.Fields("Description").Value = descrizione
        rrcd4.Fields("IdValuta").Value = idValuta
        rrcd4.Fields("Definito").Value = -1
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = numTrans
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' Example: conti -300 makes this leg eurodepositi 300, while the first leg above became
        ' europrelievi 300, so the pair still offsets.
        rrcd4.Fields("europrelievi").Value = conti
        rrcd4.Fields("AValuta").Value = DValuta
        rrcd4.Fields("DValuta").Value = 0
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * -1
            rrcd4.Fields("AValuta").Value = 0
        End If
        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * -1
            rrcd4.Fields("DValuta").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        ' The counter-entry of this pair also goes on the F_ContoInvii account, not on the account
        ' that was summed.
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        On Error Resume Next
        ' As before, IdValuta is 1001 here, so the importo columns take the normalised euro
        ' values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rrcd1Update(rrcd4)
        ' Closing here matters for the next call, which opens rrcd4 again at the start of its
        ' first pair.
        rrcd4.Close()
' On reaching uscita3, the second pass has either written both rows and closed rrcd4, or skipped
' them before rrcd4 was opened.
uscita3:
    End Sub


End Module
