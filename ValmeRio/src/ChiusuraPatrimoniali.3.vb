' Closes out one balance-sheet position by posting two linked double-entry transactions through a
' transit account. Each transaction adds two rows to rrcd4 that share one transaction number. The
' first moves the amount from the account in rrcd0 onto the transit account, keeping rrcd0's site,
' currency and reporting project. The second moves it back onto the same account under the site,
' administrative site and currency passed in, with project 10000001 for both project fields. rrcd0
' must already sit on the source record and rrcd4 must accept AddNew. Both transaction numbers are
' then stored together in partitadoppiaCollegate through rrcd1.
Partial Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The three ByRef arguments are only read here; they become IdSedeCompetenza, IdSedeAmm and
    ''' IdValuta on the two rows of the second transaction. The amounts come from the form-level
    ''' importo, Euro and DValuta.
    ''' </summary>
    Private Sub ChiudiAONG(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)
        Dim IdConto As Double
        ' Nothing is numbered or written when IsNothing.IsNt reports Euro, so no half-built pair
        ' of transactions can appear.
        If IsNothing.IsNt(Euro) Then Exit Sub
        ' After this call iii holds the transaction number that both rows of the first transaction
        ' use. It is also kept in N_TransL1 for the link record at the end.
        Call ErrorHandling.AggiornaProgressivoPrimaNota(iii)
        Nr_RecordT.Text = iii
        N_TransL1 = iii
        Sede_Passaggio = Id_SedeGlobale
        ' Inizio is set only while it is still empty and Fine moves on every number, so over
        ' repeated calls they bound the range of transaction numbers this form has written.
        If IsNothing.IsNt(Inizio) Then Inizio = iii
        Fine = iii
        With rrcd4
            ' First row of transaction one: the source account from rrcd0 on the deposit side.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            IdConto = .Fields("idconto").Value
            ' Badge is copied only for accounts where F_UsaBadge is true, so it is left unset on
            ' other accounts.
            If F_UsaBadge(IdConto) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            ' The contact stays 0 unless rrcd0 has one and the account is flagged by F_Anagrafica.
            ' VB's And evaluates both sides, so F_Anagrafica is called even when the contact is
            ' empty.
            If Not IsNothing.IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(IdConto) = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' Only idprogetto is forced to 10000001; idprogettorendiconto still follows the source
            ' record in this transaction.
            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = vbTrue
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' The earlier zeroing is overwritten here: this row takes importo, Euro and DValuta on
            ' the deposit side. The matching transit row below puts the same values on the
            ' withdrawal side.
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            ' A negative amount is moved to the opposite column as a positive one. For example,
            ' DValuta = -30 gives AValuta = 30 and DValuta = 0. The euro and importo pairs below
            ' are normalised the same way.
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If
            ' For IdValuta 1001 the currency columns mirror the euro columns, both before and
            ' after the sign swaps. Trace with Euro = -50: the first copy gives importodepositi =
            ' -50. The swaps give europrelievi = 50 and importoprelievi = 50. The second copy
            ' keeps importodepositi = 0 and importoprelievi = 50.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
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
            ' The ISO code is found through the reporting project's currency, not through
            ' IdValuta. The exchange rate is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        ' Each row is passed to Cn_rcd1Update before the next AddNew on rrcd4, so this row is
        ' handled before the next one starts.
        Cn_rcd1Update(rrcd4)
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            ' Check2 chooses between the two transit accounts. The same choice is repeated for the
            ' third row, so both transactions use the same transit account.
            If Check2.CheckState = CheckState.Unchecked Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If
            ' The transit account has no group in rrcd0, so its group comes from Conto_Collegato.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = 10000001
            IdConto = .Fields("idconto").Value
            If F_UsaBadge(IdConto) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = vbTrue
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            ' Same amounts as the first row on the opposite side, so the two rows of transaction
            ' one cancel out.
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta
            ' Here AValuta carries DValuta, so this check is the one that acts. A negative DValuta
            ' ends up as a positive DValuta with AValuta = 0.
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
        End With
        Cn_rcd1Update(rrcd4)

        ' Second transaction with a new number, kept in N_TransL2. It reverses the first one onto
        ' the target site and currency given by the arguments.
        Call ErrorHandling.AggiornaProgressivoPrimaNota(iii)
        Nr_RecordT.Text = iii
        N_TransL2 = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNothing.IsNt(Inizio) Then Inizio = iii
        Fine = iii
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            If Check2.CheckState = CheckState.Unchecked Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()
            End If
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idContatto").Value = 0
            IdConto = .Fields("idconto").Value
            If F_UsaBadge(IdConto) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            ' From this row on, site, administrative site and currency come from the arguments,
            ' not from rrcd0.
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idprogetto").Value = 10000001
            ' Both project fields are fixed to 10000001 in this transaction, so the ISO code below
            ' comes from that project's reporting currency.
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = vbTrue
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' With C_Valuta 1001 the currency amount is the euro amount. Otherwise it is importo.
            ' The 1001 copy further down yields the same result either way.
            If C_Valuta <> 1001 Then
                .Fields("importodepositi").Value = importo
            Else
                .Fields("importodepositi").Value = Euro
            End If
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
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
        End With
        Cn_rcd1Update(rrcd4)
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            ' Last row: back to the source account and group from rrcd0, on the withdrawal side,
            ' so transaction two also balances against the transit row above.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            IdConto = .Fields("idconto").Value
            If F_UsaBadge(IdConto) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            If Not IsNothing.IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(IdConto) = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("idprogetto").Value = 10000001
            .Fields("idprogettorendiconto").Value = 10000001
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = vbTrue
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            ' Mirrors the deposit-side choice of the third row, so importoprelievi here equals
            ' importodepositi there.
            If C_Valuta <> 1001 Then
                .Fields("importoprelievi").Value = importo
            Else
                .Fields("importoprelievi").Value = Euro
            End If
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
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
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
        End With
        ' After this save the four rows are written. What follows only records the link between
        ' the two transaction numbers.
        Cn_rcd1Update(rrcd4)
        With rrcd1
            ' Looks up an existing link row keyed on the first transaction number and the current
            ' site. rrcd1 must be closed at this point, because it is opened here and closed again
            ' below.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A new link row is added only when none exists; otherwise the existing row is
            ' overwritten, so repeating the closing for the same N_TransL1 does not add a second
            ' link. The form name is cut to 100 characters and is written only on new rows.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Strings.Left(Name, 100)
            End If
            ' All four number slots are reset first. Slots 2 and 3 always end at 0, and slot 1
            ' stays 0 if the value for it is empty.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            ' numerotransazione holds the first transaction and NumeroTransazione1 the second,
            ' which ties the pair together.
            If Not IsNothing.IsNt(N_TransL1) Then .Fields("numerotransazione").Value = N_TransL1
            If Not IsNothing.IsNt(N_TransL2) Then .Fields("NumeroTransazione1").Value = N_TransL2
            ' Update and Close release the pessimistic lock taken by the keyset cursor opened
            ' above.
            .Update()
            .Close()
        End With
    End Sub
End Class
