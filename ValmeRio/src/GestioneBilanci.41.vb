' Posts a closing entry as two linked double-entry transactions in partitadoppia, then records the
' link between them in partitadoppiaCollegate. The first transaction puts the amounts on the
' deposit and Dare side of the account held by the current rrcd0 row, and on the withdrawal and
' Avere side of a transit account. The second transaction puts the same amounts on the opposite
' sides, this time under the site, administrative site and currency passed in by the caller. Both
' transactions are written through the shared recordset rrcd4 and numbered by the shared counter
' iii. The link row is written through rrcd1 on the shared connection cn.
Imports ADODB

Partial Module GestioneBilanci


    ''' <summary>
    ''' On entry rrcd4 must already be open on partitadoppia, because the first AddNew runs before
    ''' any Open here. On entry rrcd1 must be closed, and rrcd0 must sit on the source row. On
    ''' return rrcd4 and rrcd1 are closed. nr_record holds the second transaction number, and FineCf
    ''' holds the last number posted.
    ''' </summary>
    Public Sub ChiudiField(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef importo As Double, ByRef Euro As Double, ByVal ImpReport As Double, ByRef DValuta As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean, ByRef InizioCf As Integer, ByRef FineCf As Integer)
        ' Any error shows its message and leaves the procedure with the error, so a failed AddNew
        ' or Update stops the later rows and the link record from being written.
        On Error GoTo Erroregestionibilanci
        ' The value iii holds after this call numbers both rows of the first transaction.
        Call AggiornaProgressivoPrimaNota(iii)

        ' N_Trans1 and N_Trans2 both start at the first number. N_Trans2 is moved to the second
        ' number later, while N_Trans1 stays as the key of the link record.
        nr_record = iii
        N_Trans1 = iii
        N_Trans2 = iii
        Sede_Passaggio = Id_SedeGlobale

        ' InizioCf is set only when IsNt flags it, so across repeated calls it keeps the first
        ' number of the run while FineCf follows the latest one.
        If IsNt(InizioCf) Then InizioCf = iii
        FineCf = iii

        ' First row. The account, group, contact and sites come from rrcd0, and the amounts go on
        ' the deposit and Dare side.
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg

            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""    'riferimento utente

            .Fields("Loco").Value = rrcd0.Fields("LocoPN").Value
            '-----------------------------------------------------
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

            .Fields("idContatto").Value = 0

            ' Badge is copied only for accounts that F_UsaBadge accepts; for other accounts it is
            ' not set here.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If


            ' idContatto stays 0 unless IsNt does not flag rrcd0's contact and F_Anagrafica
            ' accepts the account. And does not short-circuit, so F_Anagrafica is called in every
            ' case.
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            '-----------------------------------------------------
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' The project is derived from the account by Progetto_Collegato, while the reporting
            ' project is copied from rrcd0.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            '--------------------------------------------------
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            '--------------------------------------------------

            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

            .Fields("Darerendiconto").Value = ImpReport
            .Fields("AvereRendiconto").Value = 0

            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0


            ' A negative amount is moved to the other side as a positive value. Example: Euro =
            ' -30 gives eurodepositi -30 and europrelievi 0. The first check does nothing, and the
            ' second sets europrelievi to 30 and eurodepositi to 0. The withdrawal side is checked
            ' first, so a value moved from it is never moved back.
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

            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value

            ' The same flip applies to the report amount: ImpReport = -12 ends as AvereRendiconto
            ' 12 and DareRendiconto 0.
            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
            End If
            ' For IdValuta 1001 the currency columns are overwritten with the already normalized
            ' euro columns, so importo is ignored and Euro sets both pairs.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            ' TassoCambio is fixed at 1 whatever the currency.
            .Fields("TassoCambio").Value = 1
        End With
        ' Update stores the first row before AddNew starts the second one; both rows share
        ' numerotransazione iii.
        rrcd4.Update()
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg

            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = "" ' riferimento utente
            .Fields("idContatto").Value = 0


            ' Check2 chooses which transit account takes the balancing row. The same choice is
            ' made again for the opening row of the second transaction.
            If Check2 = True Then 'Temporary

                .Fields("idconto").Value = F_IdContoTransitorioE 'Temporary passaggio
            Else
                .Fields("idconto").Value = F_IdContoTransitorio
            End If

            ' The group is derived from the chosen transit account by Conto_Collegato rather than
            ' copied from rrcd0. The contact is left at 0 for this row.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("Loco").Value = rrcd0.Fields("LocoPN").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' The sides are the reverse of the first row, so the pair balances even after the sign
            ' flips. Importo 100 gives a deposit of 100 above and a withdrawal of 100 here.
            ' Importo -100 gives a withdrawal of 100 above and a deposit of 100 here.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = ImpReport


            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value

            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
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
            .Fields("TassoCambio").Value = 1
        End With
        rrcd4.Update()
        ' rrcd4 is closed so it can be reopened further down for the second transaction.
        rrcd4.Close()

        ' After P_AggiornaLoco runs, the Loco column of every row of the first transaction at this
        ' site is overwritten directly from rrcd0's LocoPN.
        P_AggiornaLoco(iii, Id_SedeGlobale)

        ' LocoPN True gives Loco = 1; any other value gives 0. With iii = 57 and site 3, the
        ' statement ends "where numerotransazione = 57 and IdSede = 3".
        If rrcd0.Fields("LocoPN").Value = True Then
            sql = "Update Partitadoppia set Loco = 1"
        Else
            sql = "Update Partitadoppia set Loco = 0"
        End If
        sql = sql & vbCrLf & " where numerotransazione = " & iii
        sql = sql & vbCrLf & " and IdSede  = " & Id_SedeGlobale

        cn.Execute(sql)


        ' The IdTransazione = 0 filter reopens partitadoppia on rrcd4 with the keyset cursor and
        ' pessimistic lock, so AddNew and Update can write the next two rows.
        Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' The counter advances again, and the new iii numbers both rows of the second transaction.
        Call AggiornaProgressivoPrimaNota(iii)

        ' N_Trans1 already holds the first number from above, so this guard leaves it alone.
        ' N_Trans2 and nr_record move to the second number.
        If IsNt(N_Trans1) Then N_Trans1 = iii
        N_Trans2 = iii
        nr_record = iii
        Sede_Passaggio = Id_SedeGlobale

        ' InizioCf was already set above, so only FineCf changes, to the second number.
        If IsNt(InizioCf) Then InizioCf = iii
        FineCf = iii


        ' Third row, on the transit account's deposit and Dare side. The sites and currency come
        ' from C_Sede, C_SedeAmm and C_Valuta instead of rrcd0.
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg

            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = "" 'riferimento utente

            If Check2 = True Then
                .Fields("idconto").Value = F_IdContoTransitorioE 'Temporary
            Else
                .Fields("idconto").Value = F_IdContoTransitorio
            End If

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            '-----------------------------------------------------
            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            '-----------------------------------------------------
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            '--------------------------------------------------
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            '--------------------------------------------------

            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

            .Fields("Darerendiconto").Value = ImpReport
            .Fields("AvereRendiconto").Value = 0

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value

            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
            End If

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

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

            ' IdValuta here comes from C_Valuta, so the 1001 check follows the caller's currency
            ' rather than rrcd0's.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("TassoCambio").Value = 1
        End With
        rrcd4.Update()
        ' Fourth row, on the rrcd0 account's withdrawal and Avere side, under the caller's sites
        ' and currency. The contact rule is the same as for the first row.
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg

            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""    'riferimento utente

            '-----------------------------------------------------
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            ' The group is copied from rrcd0 because the account is rrcd0's own.
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            '--------------------------------------------------
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            '--------------------------------------------------

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = ImpReport

            .Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0

            If .Fields("AvereRendiconto").Value < 0 Then
                .Fields("DareRendiconto").Value = .Fields("AvereRendiconto").Value * -1
                .Fields("AvereRendiconto").Value = 0
            End If
            If .Fields("DareRendiconto").Value < 0 Then
                .Fields("AvereRendiconto").Value = .Fields("DareRendiconto").Value * -1
                .Fields("DareRendiconto").Value = 0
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
        End With
        rrcd4.Update()
        rrcd4.Close()

        ' For the second transaction only P_AggiornaLoco runs; the direct Loco statement above
        ' covered the first transaction only.
        P_AggiornaLoco(N_Trans2, Id_SedeGlobale)

        ' The link row is looked up by the first transaction number and site. An existing row is
        ' overwritten; a new row is added only when none matches.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A new link row gets the site and the first 100 characters of nome in Form. An
            ' existing row keeps its Form.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Left(nome, 100)
            End If
            ' All four numbers are reset to 0 before the known ones are filled in, so an existing
            ' row loses any NumeroTransazione2 and NumeroTransazione3. Example: transactions 57
            ' and 58 give numerotransazione 57, NumeroTransazione1 58, and 0 in the other two.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0 'principale
            .Fields("NumeroTransazione2").Value = 0  'Collegata temporary
            .Fields("NumeroTransazione3").Value = 0

            If Not IsNt(N_Trans1) Then .Fields("numerotransazione").Value = N_Trans1
            If Not IsNt(N_Trans2) Then .Fields("NumeroTransazione1").Value = N_Trans2
            .Update()
            .Close()
        End With
        ' Leaves before the handler on success.
        Exit Sub
Erroregestionibilanci:
        MsgBox(Err.Description)
        ' The row left pending in rrcd4 is dropped, so the next posting starts clean, and the
        ' error goes back to the caller, which then keeps the work row.
        Dim errNumero As Integer = Err.Number
        ' The number and description are copied before the cleanup, so the error raised below
        ' carries the original values.
        Dim errDescrizione As String = Err.Description
        ' CancelUpdate and Close run only when rrcd4 is not already closed, such as after the
        ' Close that follows each pair of rows.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd4.CancelUpdate() : rrcd4.Close()
        Err.Raise(errNumero, , errDescrizione)
    End Sub


End Module
