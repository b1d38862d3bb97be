' Moves one account's balance for project 10000001 out of the currently selected row of rrcd0 and
' into a bucket defined by the site, administrative site and currency passed in, using the transit
' account as the bridge. It sums the matching ledger rows in rrcd2 and caps that sum at the amount
' still left to move, held in the form-level importo and Euro fields. It then writes two linked
' transactions through rrcd4, each with two balanced rows. The first moves the amount from the
' source row's account into the transit account. The second moves it from the transit account back
' onto the same account under project 10000001 and the given bucket. A partitadoppiaCollegate row
' links the two transaction numbers, and importo and Euro are reduced by what was posted.
Imports ADODB
Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects rrcd0 to sit on the source row, rrcd4 to be open for inserts, and rrcd1 and rrcd2 to
    ''' be closed, since both are opened here. The ByRef parameters are only read, never assigned.
    ''' </summary>
    Private Sub Aggiorna_Ong(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)

        ' Builds the net balance of the source account: deposits minus withdrawals, once in the
        ' row currency (Valuta) and once in euro (Euro).
        sql = "select"
        sql = sql & vbCrLf & " sum(Importodepositi-importoprelievi) as Valuta,"
        sql = sql & vbCrLf & " sum(Eurodepositi-Europrelievi) as Euro"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idconto= " & rrcd0.Fields("idconto").Value
        ' Only rows already booked under project 10000001 are summed, so the result is what that
        ' project currently holds for this account.
        sql = sql & vbCrLf & " and idProgettoRendiconto = " & 10000001
        ' Each bucket filter is added only when IsNt does not report the parameter as empty. An
        ' empty parameter widens the sum to every site or currency.
        If Not IsNt(C_Sede) Then sql = sql & vbCrLf & " and IdSedeCompetenza = " & C_Sede
        If Not IsNt(C_SedeAmm) Then sql = sql & vbCrLf & " and IdSedeamm = " & C_SedeAmm
        If Not IsNt(C_Valuta) Then sql = sql & vbCrLf & " and IdValuta = " & C_Valuta
        ' The date window runs from the value MinoreStringaData derives from the balance date up
        ' to the closing date typed in the form.
        sql = sql & vbCrLf & " and DataReport between   " & MinoreStringaData(F_DataBilancio) & " and  " & StringaData(CDate(Data.Text))


        ' rrcd2 stays open until the last line. Every early exit below closes it first so the next
        ' call can reopen it.
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd2.EOF Then
            rrcd2.Close()
            Exit Sub
        End If
        ' Both totals start at 0, so a NULL sum from an aggregate over no rows leaves them at zero
        ' instead of carrying the previous call's values.
        EuroD = 0
        ImportoD = 0
        If Not IsNt(rrcd2.Fields("Valuta").Value) Then ImportoD = rrcd2.Fields("Valuta").Value

        If Not IsNt(rrcd2.Fields("Euro").Value) Then EuroD = rrcd2.Fields("Euro").Value
        ' When IsNt reports the euro total as empty, nothing is written and importo and Euro stay
        ' unchanged.
        If IsNt(EuroD) Then
            rrcd2.Close()
            Exit Sub
        End If

        ' A bucket whose euro balance has the opposite sign to the amount still to close is
        ' skipped. For example, with Euro = 100 and EuroD = -20, no rows are posted.
        If Euro > 0 And EuroD < 0 Then
            rrcd2.Close()
            Exit Sub
        End If
        If Euro < 0 And EuroD > 0 Then
            rrcd2.Close()
            Exit Sub
        End If


        ' Caps the euro amount so it never exceeds the remainder, keeping the sign. With Euro =
        ' 100 and EuroD = 150, EuroD becomes 100. With Euro = -80 and EuroD = -30, EuroD stays
        ' -30.
        If EuroD > Euro And Euro > 0 Then EuroD = Euro

        If EuroD < Euro And Euro < 0 Then EuroD = Euro


        ' The currency amount is capped the same way. No sign check is made for it, so ImportoD
        ' can still differ in sign from importo.
        If ImportoD > importo And importo > 0 Then ImportoD = importo
        If ImportoD < importo And importo < 0 Then ImportoD = importo
        ' creo una transazione di origine
        AggiornaProgressivoPrimaNota(iii)
        ' AggiornaProgressivoPrimaNota supplies the next transaction number in iii. Inizio keeps
        ' the first number issued across calls, and Fine keeps the last.
        Nr_Record.Text = CStr(iii)
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        ' N_TransL1 keeps the first transaction number for the link row written at the end.
        N_TransL1 = iii
        ' First row of transaction L1 sits on the source account and copies its grouping, site,
        ' project and currency from rrcd0. The contact is copied only when F_Anagrafica allows it
        ' for this account.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = Data.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("idContatto").Value = 0
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0

            ' Every generated row is marked Definito = -1, the Visual Basic True value, with
            ' Spunta and Correzione cleared.
            .Fields("Definito").Value = -1


            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' Books on the side opposite to the remaining balance, which removes it from the
            ' source. With importo = 50, ImportoD goes to withdrawals. With importo = -50, it goes
            ' to deposits.
            If importo < 0 Then
                .Fields("importodepositi").Value = ImportoD
                .Fields("importoprelievi").Value = 0
            Else
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = ImportoD
            End If

            If Euro < 0 Then
                .Fields("eurodepositi").Value = EuroD
                .Fields("europrelievi").Value = 0
            Else
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = EuroD
            End If

            ' Normalises the row so no column holds a negative value. A negative withdrawal of -30
            ' becomes a deposit of 30, and the reverse for deposits. The same swap is repeated for
            ' the currency columns and in every later row.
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

        End With
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        ' For currency id 1001 the currency columns are overwritten with the euro columns, so both
        ' pairs carry the same amounts.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            ' The report-currency amounts are the row-currency amounts times the rate from
            ' F_TassoRendiconto for this currency, date and project. TassoCambio stores the
            ' reciprocal of that rate, so a rate of 0 would fail on the division.
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With
        ' Cn_rcd1Update saves this row before AddNew starts the next one. Without the save, the
        ' pending row's values would not be kept.
        Cn_rcd1Update(rrcd4)


        ' ora 
        With rrcd4
            ' Second row of L1 has the same transaction number and puts the balancing side on the
            ' transit account. It keeps the source row's project, site and currency, so L1 moves
            ' the amount between two accounts within the same bucket.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = Data.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            ' Check2 selects which of the two transit accounts is used. The same choice is
            ' repeated in transaction L2 so that both transactions meet on one transit account.
            If Check2.CheckState = 0 Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else

                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If

            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0

            .Fields("Definito").Value = -1


            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' The sides are the mirror of the first row. Deposits and withdrawals across the two
            ' rows therefore match, and the transaction balances.
            If importo < 0 Then
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = ImportoD
            Else
                .Fields("importodepositi").Value = ImportoD
                .Fields("importoprelievi").Value = 0
            End If
            If Euro < 0 Then
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = EuroD
            Else
                .Fields("eurodepositi").Value = EuroD
                .Fields("europrelievi").Value = 0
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

        End With
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With

        Cn_rcd1Update(rrcd4)


        ' A second transaction number is issued. L2 carries the amount from the transit account
        ' into the target bucket.
        AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = CStr(iii)
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        ' N_TransL2 is recorded for the link row written at the end.
        N_TransL2 = iii

        ' First row of L2 reverses the transit account's side from L1 and moves it into project
        ' 10000001 and the site, administrative site and currency passed in.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = Data.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            If Check2.CheckState = 0 Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else

                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0

            .Fields("Definito").Value = -1

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' For currency 1001 the currency columns stay 0 here and are filled from the euro
            ' columns further down. If importo is exactly 0, neither branch runs and the currency
            ' columns also stay 0.
            If importo < 0 And C_Valuta <> 1001 Then
                .Fields("importodepositi").Value = ImportoD
                .Fields("importoprelievi").Value = 0
            ElseIf importo > 0 And C_Valuta <> 1001 Then

                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = ImportoD
            End If
            If Euro < 0 Then
                .Fields("eurodepositi").Value = EuroD
                .Fields("europrelievi").Value = 0
            Else
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = EuroD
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
        End With
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With

        Cn_rcd1Update(rrcd4)

        ' Second row of L2 puts the amount back on the source account, now under project 10000001
        ' and the target bucket. The net effect is a transfer of the account's balance between
        ' buckets.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = Data.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            If importo < 0 And C_Valuta <> 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = ImportoD
            ElseIf importo > 0 And C_Valuta <> 1001 Then
                .Fields("importodepositi").Value = ImportoD
                .Fields("importoprelievi").Value = 0
            End If
            ' The euro side is chosen from the sign of EuroD rather than Euro. After the sign
            ' checks above, the two give the same side whenever Euro is non-zero.
            If EuroD < 0 Then
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = EuroD
            Else
                .Fields("eurodepositi").Value = EuroD
                .Fields("europrelievi").Value = 0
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
        End With
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        With rrcd4
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With

        Cn_rcd1Update(rrcd4)

        ' Records that N_TransL1 and N_TransL2 belong together in partitadoppiaCollegate. An
        ' existing row for the same number and site is reused rather than duplicated.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                ' A new link row stores the form name, cut to 100 characters.
                .Fields("Form").Value = Strings.Left(Name, 100)
            End If
            ' The slots are reset before filling, so a reused row loses any numbers it held
            ' before. NumeroTransazione2 and NumeroTransazione3 always end at 0 here.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If Not IsNt(N_TransL1) Then .Fields("numerotransazione").Value = N_TransL1
            If Not IsNt(N_TransL2) Then .Fields("NumeroTransazione1").Value = N_TransL2
            .Update()
            .Close()
        End With


        ' Reduces the shared remainder by what was posted. A later call then moves only the part
        ' still left, and once it reaches 0 the cap above keeps any further postings to 0.
        importo = importo - ImportoD
        Euro = Euro - EuroD

        ' This is the normal-path close of the balance query. The early exits close it on their
        ' own paths.
        rrcd2.Close()

    End Sub
End Class
