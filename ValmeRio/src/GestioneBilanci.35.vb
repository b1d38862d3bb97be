' Posts a transfer through a transitory account into the double-entry journal as two transactions,
' then links them. Estingui takes its account, group, badge, contact, currency and project data
' from the current row of rrcd0. It appends four rows to rrcd4 and then writes one row in
' partitadoppiaCollegate through rrcd1. Each transaction number comes from
' AggiornaProgressivoPrimaNota through the shared iii. The shared N_Trans1, N_Trans2 and
' Sede_Passaggio are left holding the values set here. rrcd0 must be positioned and rrcd4 open for
' adding before the call, and rrcd4 is closed on return.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Writes two balanced transactions with the same amounts. In the first, the rrcd0 account gets
    ''' a deposit of importo/Euro and the transitory account a matching withdrawal. In the second,
    ''' the transitory account gets the deposit and the rrcd0 account the withdrawal, both charged
    ''' to C_Sede and C_SedeAmm. With importo = 100, the rrcd0 account gets +100 then −100 and the
    ''' transitory account −100 then +100. Each account therefore nets to zero, while the second
    ''' pair sits under the caller's sedi. nr_record, Inizio and Fine are handed back to the caller.
    ''' </summary>
    Public Sub Estingui(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef importo As Double, _
                        ByRef Euro As Double, ByRef DValuta As Double, ByRef data As Date, _
                        ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, _
                        ByRef Check2 As Boolean, ByRef Inizio As Integer, ByRef Fine As Integer)

        ' A failing statement stops the routine and the error goes back to the caller, so a failed
        ' save does not let the later rows or the link record be written.
        On Error GoTo ErroreEstingui
        ' AggiornaProgressivoPrimaNota fills iii with a new transaction number, and both rows that
        ' follow share it.
        AggiornaProgressivoPrimaNota(iii)
        ' nr_record and Fine are overwritten again with the second number further down, so the
        ' caller receives that one. Inizio is replaced only when IsNt(Inizio) is true, so it keeps
        ' the first number of a run while Fine moves to the latest.
        nr_record = iii

        ' N_Trans1 and N_Trans2 both start at the first number. N_Trans2 moves to the second
        ' number below, and the pair ends up in the link record.
        N_Trans1 = iii
        N_Trans2 = iii
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii

        Sede_Passaggio = Id_SedeGlobale


        ' First row of transaction one: the rrcd0 account, with importo and Euro on the deposit
        ' side and DValuta in the DValuta column.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0

            ' Badge is written only when F_UsaBadge accepts the account; otherwise the field stays
            ' as AddNew left it.
            If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            ' The contact starts at 0 and takes rrcd0's contact only when that value is not IsNt
            ' and F_Anagrafica accepts the account. And does not short-circuit, so both calls run.
            If IsNt(rrcd0.Fields("idContatto").Value) = False And _
               F_Anagrafica(.Fields("idconto").Value) = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

            ' Both sede fields come from rrcd0 here, unlike the second transaction, which uses
            ' C_Sede and C_SedeAmm.
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' Only the deposit side is filled; a negative amount is moved to the other side by the
            ' checks below.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0


            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            ' No column keeps a negative value: its absolute value moves to the opposite column
            ' and its own column is zeroed. With DValuta = -30, this row ends with DValuta 0 and
            ' AValuta 30.
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            ' The same rule applies to the euro pair and then the currency pair. Only one side of
            ' each pair is nonzero at this point, so at most one of the two checks fires. With
            ' Euro = -40, the row ends with eurodepositi 0 and europrelievi 40.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            ' When IdValuta is 1001, the currency columns are overwritten with the euro columns.
            ' This runs after the sign checks, so it copies the already flipped values; with
            ' importo = 75 and Euro = 80, both pairs end at 80.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            ' The ISO code is found through F_ValutaReport on the row's idprogettorendiconto. It
            ' follows rrcd0's value in transaction one and 10000001 in transaction two.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

        End With


        ' Cn_rcd1Update saves the pending row; the next AddNew on rrcd4 starts the second row of
        ' the same transaction.
        Cn_rcd1Update(rrcd4)

        With rrcd4

            ' Second row of transaction one: the transitory account, with the same amounts as a
            ' withdrawal and DValuta moved to AValuta, so the two rows balance.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg

            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""

            .Fields("idContatto").Value = 0
            ' Check2 picks the transitory account. The same choice is made in transaction two, so
            ' both transactions pass through the same account.
            If Check2 = False Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If
            ' The group comes from Conto_Collegato for the chosen account rather than from rrcd0,
            ' since this account is not rrcd0's.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)


            ' Badge is still copied from rrcd0 when the transitory account uses badges. No contact
            ' is copied on this row, so idContatto stays 0.
            If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0


            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta


            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

        End With

        ' Transaction one is complete once this row is saved.
        Cn_rcd1Update(rrcd4)

        '*************************************************************************************
        '   registrazione N_TRANS2
        '*************************************************************************************


        AggiornaProgressivoPrimaNota(iii)
        ' The AggiornaProgressivoPrimaNota call just above has replaced iii, so every row below
        ' carries the second transaction number.
        nr_record = iii

        ' N_Trans1 was set to the first number above and is replaced here only if IsNt(N_Trans1)
        ' is true; N_Trans2 now takes the second number.
        If IsNt(N_Trans1) Then N_Trans1 = iii
        N_Trans2 = iii

        ' Inizio and Fine follow the same rule as in transaction one, so Fine ends on the second
        ' number.
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii

        Sede_Passaggio = Id_SedeGlobale

        If IsNt(Inizio) Then Inizio = iii
        Fine = iii


        ' First row of transaction two: the transitory account takes the deposit, reversing the
        ' withdrawal it got in transaction one.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""

            If Check2 = False Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            ' From here the sede fields come from the caller's C_Sede and C_SedeAmm, and both
            ' project fields are fixed at 10000001 instead of taken from rrcd0.
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0


            ' In this row the amount checks run before DValuta is written; the pairs do not touch
            ' each other, so the order leaves the result unchanged.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If


            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

        End With

        Cn_rcd1Update(rrcd4)

        ' Last row: rrcd0's account takes the withdrawal, reversing its deposit from transaction
        ' one but under the caller's sedi.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""

            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            ' The contact is copied under the same two conditions as in the first row.
            If IsNt(rrcd0.Fields("idContatto").Value) = False And _
                  F_Anagrafica(.Fields("idconto").Value) = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

            .Fields("DValuta").Value = 0
            ' DValuta goes to the AValuta column, opposite to the row above, so transaction two
            ' balances; a negative value is flipped back as before.
            .Fields("AValuta").Value = DValuta

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
        End With

        ' With this save all four rows are written, and only the link record remains.
        Cn_rcd1Update(rrcd4)


        With rrcd1

            ' The link record is looked up by the first transaction number together with the
            ' current sede.
            sql = "select * from partitadoppiaCollegate"

            sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

            ' A keyset cursor with pessimistic locking lets the row found be edited and saved in
            ' place through rrcd1.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' When no row matches, a new one is started with the sede and the first 100 characters
            ' of nome in Form. A row that already exists keeps its Form.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Left(nome, 100)
            End If
            ' All four number fields are reset first, so an existing row loses any earlier
            ' numbers; NumeroTransazione2 and NumeroTransazione3 stay 0.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            ' numerotransazione gets N_Trans1 and NumeroTransazione1 gets N_Trans2, tying the two
            ' transactions together. A value for which IsNt is true leaves its field at 0.
            If IsNt(N_Trans1) = False Then .Fields("numerotransazione").Value = N_Trans1

            If IsNt(N_Trans2) = False Then .Fields("NumeroTransazione1").Value = N_Trans2

            .Update()
            .Close()
        End With

        ' rrcd4 is closed on success as well, so it has to be opened again before the next call.
        rrcd4.Close()
        Exit Sub
ErroreEstingui:
        ' The row left pending in rrcd4 is dropped and rrcd4 closed, as on a normal exit, so the
        ' caller's next row starts clean.
        Dim errNumero As Integer = Err.Number
        ' The number and description are saved before cleanup so they can be raised again after
        ' CancelUpdate and Close have run.
        Dim errDescrizione As String = Err.Description
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd4.CancelUpdate() : rrcd4.Close()
        ' Err.Raise hands the original number and description on to the caller; the source
        ' argument is left empty.
        Err.Raise(errNumero, , errDescrizione)
    End Sub
End Module
