' Posts an amount against the account of the current rrcd0 row and offsets it through a transitory
' account, in two double-entry transactions in partitadoppia, then links the two transactions in
' partitadoppiaCollegate. ChiudiAEuro writes through the rrcd4 recordset, which must already be
' open for AddNew when it is called; it is closed, reopened between the transactions, and left
' closed at the end. The first transaction keeps the branch, administrative branch and currency of
' rrcd0. The second posts the same amounts on the opposite sides under C_Sede, C_SedeAmm and
' C_Valuta. The shared globals iii, N_Trans1, N_Trans2, Sede_Passaggio and Id_SedeGlobale carry
' numbers and state between steps and back to the caller.
Partial Module GestioneBilanci
    Public Sub ChiudiAEuro(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef importo As Double, ByRef Euro As Double, ByRef DValuta As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean, ByRef Inizio As Integer, ByRef Fine As Integer)

        ' Errors jump to the handler, which shows the message and resumes at the statement after
        ' the one that failed, so one failing step does not stop the remaining rows from being
        ' written.
        On Error GoTo errore

        ' After this call iii holds the transaction number stamped on both rows of the first
        ' transaction; nr_record, N_Trans1 and N_Trans2 take it too, and the ByRef nr_record
        ' carries it back to the caller.
        Call AggiornaProgressivoPrimaNota(iii)
        nr_record = iii
        N_Trans1 = iii
        N_Trans2 = iii


        ' Inizio is assigned only when IsNt(Inizio) is true, while Fine is always overwritten, so
        ' the caller gets a first and last transaction number; Fine ends as the second
        ' transaction's number.
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii

        With rrcd4
            ' First row of the first transaction: the source account from rrcd0, with the amounts
            ' on the deposit side.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            ' Account and group are copied as they are from the rrcd0 row, so they refer to the
            ' same account as the source.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0


            ' verifico se il conto utilizza badge
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            ' VB's And does not short-circuit, so F_Anagrafica is called even when IsNt is true;
            ' the contact is copied only when both conditions hold, otherwise it stays 0.
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value


            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' The project is derived from the account through Progetto_Collegato rather than
            ' copied, while the reporting project comes from rrcd0.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' The same importo, Euro and DValuta go on the deposit side here and on the withdrawal
            ' side of the transitory row, so the two rows balance: importo 100 gives 100 in
            ' importodepositi here and 100 in importoprelievi below.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0

            ' A negative value is moved to the opposite column as a positive one, so no amount
            ' column stays negative. For example, DValuta -30 becomes AValuta 30 with DValuta 0.
            ' Checking both directions keeps this correct whichever column received the value.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If

            ' For IdValuta 1001 the currency columns are copied from the euro columns. This runs
            ' after the sign swaps, so it copies values that are already positive and on the right
            ' side.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' The ISO code follows the reporting project's currency, not IdValuta, and the
            ' exchange rate is fixed at 1 on every row written here.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

        End With
        ' Update commits the row before AddNew starts the next one on the same recordset.
        rrcd4.Update()



        With rrcd4
            ' Second row of the first transaction: the transitory account, with the same amounts
            ' on the withdrawal side, so the transaction sums to zero.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0

            ' Check2 chooses which transitory account is used. The same choice is repeated in the
            ' second transaction, so both transactions post to the same transitory account.
            If Check2 = False Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If
            ' Unlike the source row, the group comes from Conto_Collegato for the transitory
            ' account instead of from rrcd0.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value


            ' verifico se il conto utilizza badge
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("importodepositi").Value = 0
            ' The sides are mirrored from the first row: importo and Euro become withdrawals and
            ' DValuta goes to AValuta. A negative input is then flipped back by the sign checks
            ' below, so the two rows still stay opposite.
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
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
        rrcd4.Update()
        ' The first transaction is complete; P_AggiornaLoco receives its number and the global
        ' branch.
        rrcd4.Close()

        Call P_AggiornaLoco(iii, Id_SedeGlobale)

        Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
        ' The reopened keyset recordset with pessimistic locking is used only for AddNew below;
        ' none of the rows it returns are read.
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' iii now takes the second transaction's number. N_Trans1 keeps the first number unless
        ' IsNt(N_Trans1) is true, N_Trans2 and nr_record take the second number, and Inizio is
        ' left alone once set.
        Call AggiornaProgressivoPrimaNota(iii)
        If IsNt(N_Trans1) Then N_Trans1 = iii
        N_Trans2 = iii
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        nr_record = iii
        Sede_Passaggio = Id_SedeGlobale


        If IsNt(Inizio) Then Inizio = iii
        Fine = iii

        With rrcd4
            ' First row of the second transaction: the transitory account on the deposit side.
            ' This reverses the withdrawal posted to it in the first transaction.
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
            ' verifico se il conto utilizza badge
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

            ' From here the branch, administrative branch and currency come from the caller's
            ' parameters instead of rrcd0. The 1001 checks below therefore test C_Valuta.
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta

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
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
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
        rrcd4.Update()

        With rrcd4
            ' Last row: the source account on the withdrawal side under the C_ values. The amounts
            ' deposited to it under rrcd0's branch and currency are taken back out under the new
            ' ones.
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

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idContatto").Value = 0
            ' verifico se il conto utilizza badge
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            ' As in the first row, the contact is copied only when rrcd0 has one according to IsNt
            ' and F_Anagrafica accepts the account; both calls always run.
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("IdValuta").Value = C_Valuta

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
                .Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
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
        rrcd4.Update()
        ' rrcd4 is left closed on exit, so a caller that writes through it again must reopen it.
        rrcd4.Close()

        With rrcd1
            ' The link row is looked up by the first transaction number and the global branch.
            ' Both values are numbers concatenated straight into the SQL text.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' A new link row is created only when none exists. Form, limited to the first 100
            ' characters of nome, is set only on creation, so an existing row keeps its Form.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Left(nome, 100)
            End If
            ' All four transaction-number fields are zeroed before the first two are filled. A
            ' link row that already existed therefore loses any NumeroTransazione2 and
            ' NumeroTransazione3 it held.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            ' numerotransazione points to the first transaction and NumeroTransazione1 to the
            ' second; a number for which IsNt is true is left as 0.
            If Not IsNt(N_Trans1) Then .Fields("numerotransazione").Value = N_Trans1
            If Not IsNt(N_Trans2) Then .Fields("NumeroTransazione1").Value = N_Trans2

            .Update()
            .Close()
        End With
        ' Exit Sub keeps a normal run from falling into the error handler below.
        Exit Sub
errore:
        ' Resume Next goes back to the statement after the one that raised the error, so the
        ' procedure carries on and may write partial or default rows.
        MsgBox(Err.Description)
        Resume Next
    End Sub



End Module
