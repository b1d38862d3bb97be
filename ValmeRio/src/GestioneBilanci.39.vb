' Posts a closing move for one source ledger row as two linked double-entry transactions, each
' written as two rows through the shared recordset rrcd4, which must already be open and is closed
' at the end. The first pair copies the account, badge, sedes and currency from the current row of
' rrcd0 and balances them against a transit account. The second pair balances the transit account
' against the same rrcd0 account, but with NewBadge, C_Sede, C_SedeAmm and C_Valuta.
' AggiornaProgressivoPrimaNota is called before each pair, and the resulting numbers are kept in
' N_Trans1 and N_Trans2, linked in partitadoppiaCollegate, then passed to P_AggiornaLocoSerie.
Partial Module GestioneBilanci

   ''' <summary>
   ''' Only nr_record, Inizio and Fine are assigned here; the other ByRef arguments are only read.
   ''' rrcd0 must already be positioned on the source row, because all four rows take fields from
   ''' it.
   ''' </summary>
   Public Sub ChiudiAEuroBadge(ByRef NewBadge As String, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef importo As Double, ByRef Euro As Double, ByRef DValuta As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean, ByRef Inizio As Integer, ByRef Fine As Integer)


      ' Called before the first pair, so iii holds the number stamped on rows 1 and 2; the same
      ' call is made again before the second pair.
      AggiornaProgressivoPrimaNota(iii)


      nr_record = iii
      ' N_Trans1 is assigned only when IsNt reports it unset, so a value already present is kept.
      ' N_Trans2 is overwritten here and again after the second call, so it ends with the second
      ' number.
      If IsNt(N_Trans1) Then N_Trans1 = iii
      N_Trans2 = iii

      ' Sede_Passaggio is set to the current sede before each pair.
      Sede_Passaggio = Id_SedeGlobale
      ' Inizio follows the same rule as N_Trans1 and Fine the same rule as N_Trans2: across both
      ' pairs Inizio keeps the first number it receives and Fine ends with the last.
      If IsNt(Inizio) Then Inizio = iii
      Fine = iii


      ' First row: the rrcd0 account on the deposit side, with that row's group, badge, contact,
      ' sedes, currency and reporting project.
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
         ' Badge is copied only for accounts where F_UsaBadge returns True. idContatto stays 0
         ' unless the source contact is set and F_Anagrafica accepts the account; this And
         ' evaluates both sides.
         If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
         If IsNt(rrcd0.Fields("idContatto").Value) = False And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

         'VariabiliContabili
         .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
         .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

         ' The project comes from the account through Progetto_Collegato, not from rrcd0, while
         ' the reporting project is copied directly.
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


         ' Amounts go on the deposit side. For example, importo 200, Euro 180 and DValuta 200 give
         ' importodepositi 200, eurodepositi 180, DValuta 200 and zero withdrawals.
         .Fields("importodepositi").Value = importo
         .Fields("importoprelievi").Value = 0
         .Fields("eurodepositi").Value = Euro
         .Fields("europrelievi").Value = 0
         .Fields("DValuta").Value = DValuta
         .Fields("AValuta").Value = 0
         ' Each pair of checks moves a negative value to the opposite column as a positive amount,
         ' so no column ends negative. With Euro = -180, eurodepositi becomes 0 and europrelievi
         ' becomes 180.
         If .Fields("AValuta").Value < 0 Then .Fields("DValuta").Value = .Fields("AValuta").Value * -1 : .Fields("AValuta").Value = 0
         If .Fields("DValuta").Value < 0 Then .Fields("AValuta").Value = .Fields("DValuta").Value * -1 : .Fields("DValuta").Value = 0


         If .Fields("europrelievi").Value < 0 Then .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1 : .Fields("europrelievi").Value = 0
         If .Fields("eurodepositi").Value < 0 Then .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1 : .Fields("eurodepositi").Value = 0

         If .Fields("importoprelievi").Value < 0 Then .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1 : .Fields("importoprelievi").Value = 0
         If .Fields("importodepositi").Value < 0 Then .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1 : .Fields("importodepositi").Value = 0
         ' For currency id 1001 the local-amount columns are replaced by the euro columns after
         ' the sign swaps, so the two sets match exactly.
         If .Fields("IdValuta").Value = 1001 Then
            .Fields("importodepositi").Value = .Fields("eurodepositi").Value
            .Fields("importoprelievi").Value = .Fields("europrelievi").Value
         End If
         .Fields("Darerendiconto").Value = 0
         .Fields("AvereRendiconto").Value = 0

         ' IsoValuta is derived from the reporting project's currency through F_ValutaReport and
         ' F_ValutaIso. TassoCambio is fixed at 1 whatever the row currency.
         .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
         .Fields("TassoCambio").Value = 1
         If .Fields("IdValuta").Value = 1001 Then
            .Fields("importodepositi").Value = .Fields("eurodepositi").Value
            .Fields("importoprelievi").Value = .Fields("europrelievi").Value

         End If

      End With
      ' The row is passed to Cn_rcd1Update before the next AddNew starts another row on the same
      ' recordset.
      Cn_rcd1Update(rrcd4)


      'SCRITTURA DEL CONTO TRANSITORIO

      With rrcd4
         ' Second row: same transaction number, dates and description, booked on a transit account
         ' with the amounts on the withdrawal side, so it balances the first row.
         .AddNew()
         .Fields("idsede").Value = Id_SedeGlobale
         .Fields("numerotransazione").Value = iii
         .Fields("dataTransazione").Value = DataReg
         .Fields("dataFattura").Value = DataReg
         .Fields("DataReport").Value = DataReg
         .Fields("Description").Value = descrizione
         .Fields("Ref_Nr").Value = ""
         .Fields("idContatto").Value = 0
         ' Check2 chooses the transit account: False gives F_IdContoTransitorio and True gives
         ' F_IdContoTransitorioE. Group and project then follow from that account.
         If Check2 = False Then
            .Fields("idconto").Value = F_IdContoTransitorio()
         Else
            .Fields("idconto").Value = F_IdContoTransitorioE()
         End If
         .Fields("IdGruppo").Value = Conto_Collegato((.Fields("idconto").Value))
         .Fields("idprogetto").Value = Progetto_Collegato((.Fields("idconto").Value))

         .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

         'VariabiliContabili
         .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
         .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

         If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
         .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
         .Fields("Spunta").Value = 0
         .Fields("Correzione").Value = 0
         .Fields("Definito").Value = True
         .Fields("importodepositi").Value = 0
         .Fields("importoprelievi").Value = 0
         .Fields("eurodepositi").Value = 0
         .Fields("europrelievi").Value = 0
         ' This row mirrors the first: importo, Euro and DValuta land in importoprelievi,
         ' europrelievi and AValuta. In the earlier example, europrelievi 180 here matches
         ' eurodepositi 180 there, and a negative Euro flips both rows in the same way.
         .Fields("importodepositi").Value = 0
         .Fields("importoprelievi").Value = importo
         .Fields("eurodepositi").Value = 0
         .Fields("europrelievi").Value = Euro
         .Fields("DValuta").Value = 0
         .Fields("AValuta").Value = DValuta
         If .Fields("AValuta").Value < 0 Then .Fields("DValuta").Value = .Fields("AValuta").Value * -1 : .Fields("AValuta").Value = 0
         If .Fields("DValuta").Value < 0 Then .Fields("AValuta").Value = .Fields("DValuta").Value * -1 : .Fields("DValuta").Value = 0

         If .Fields("europrelievi").Value < 0 Then .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1 : .Fields("europrelievi").Value = 0
         If .Fields("eurodepositi").Value < 0 Then .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1 : .Fields("eurodepositi").Value = 0

         If .Fields("importoprelievi").Value < 0 Then .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1 : .Fields("importoprelievi").Value = 0
         If .Fields("importodepositi").Value < 0 Then .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1 : .Fields("importodepositi").Value = 0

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


      ' Second pair: rows 3 and 4 are stamped with the value iii holds after this call, and
      ' N_Trans2, nr_record and Fine are updated to that value.
      AggiornaProgressivoPrimaNota(iii)
      If IsNt(N_Trans1) Then N_Trans1 = iii
      N_Trans2 = iii


      nr_record = iii

      Sede_Passaggio = Id_SedeGlobale
      If IsNt(Inizio) Then Inizio = iii
      Fine = iii
      ' Third row: the transit account again, chosen by Check2 as before, now on the deposit side.
      ' It carries NewBadge and the caller's C_Sede, C_SedeAmm and C_Valuta instead of the rrcd0
      ' values.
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

         .Fields("IdGruppo").Value = Conto_Collegato((.Fields("idconto").Value))
         .Fields("idContatto").Value = 0
         If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = NewBadge
         'PROGETTO
         .Fields("idprogetto").Value = Progetto_Collegato((.Fields("idconto").Value))

         .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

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
         ' importo is written only when C_Valuta is not 1001. For 1001 the column stays 0 until
         ' the override below copies eurodepositi into it.
         If C_Valuta <> 1001 Then
            .Fields("importodepositi").Value = importo
         End If
         .Fields("importoprelievi").Value = 0
         .Fields("eurodepositi").Value = Euro
         .Fields("europrelievi").Value = 0
         .Fields("DValuta").Value = DValuta
         .Fields("AValuta").Value = 0
         If .Fields("AValuta").Value < 0 Then .Fields("DValuta").Value = .Fields("AValuta").Value * -1 : .Fields("AValuta").Value = 0
         If .Fields("DValuta").Value < 0 Then .Fields("AValuta").Value = .Fields("DValuta").Value * -1 : .Fields("DValuta").Value = 0

         If .Fields("europrelievi").Value < 0 Then .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1 : .Fields("europrelievi").Value = 0
         If .Fields("eurodepositi").Value < 0 Then .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1 : .Fields("eurodepositi").Value = 0

         If .Fields("importoprelievi").Value < 0 Then .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1 : .Fields("importoprelievi").Value = 0
         If .Fields("importodepositi").Value < 0 Then .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1 : .Fields("importodepositi").Value = 0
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

      ' Fourth row: the rrcd0 account on the withdrawal side, with NewBadge, the C_ sedes and
      ' C_Valuta, balancing the transit entry of the third row.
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
         'PROGETTO
         .Fields("idprogetto").Value = Progetto_Collegato((.Fields("idconto").Value))
         .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
         .Fields("IdSedeCompetenza").Value = C_Sede
         .Fields("IdSedeAmm").Value = C_SedeAmm

         .Fields("idContatto").Value = 0
         If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = NewBadge
         If IsNt(rrcd0.Fields("idContatto").Value) = False And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
         .Fields("IdValuta").Value = C_Valuta
         .Fields("Spunta").Value = 0
         .Fields("Correzione").Value = 0
         .Fields("Definito").Value = True
         .Fields("importodepositi").Value = 0
         .Fields("importoprelievi").Value = 0
         .Fields("eurodepositi").Value = 0
         .Fields("europrelievi").Value = 0
         .Fields("importodepositi").Value = 0
         ' Same rule as the third row, applied here to importoprelievi.
         If C_Valuta <> 1001 Then
            .Fields("importoprelievi").Value = importo
         End If
         .Fields("eurodepositi").Value = 0
         .Fields("europrelievi").Value = Euro
         .Fields("DValuta").Value = 0
         .Fields("AValuta").Value = DValuta
         If .Fields("AValuta").Value < 0 Then .Fields("DValuta").Value = .Fields("AValuta").Value * -1 : .Fields("AValuta").Value = 0
         If .Fields("DValuta").Value < 0 Then .Fields("AValuta").Value = .Fields("DValuta").Value * -1 : .Fields("DValuta").Value = 0

         If .Fields("europrelievi").Value < 0 Then .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1 : .Fields("europrelievi").Value = 0
         If .Fields("eurodepositi").Value < 0 Then .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1 : .Fields("eurodepositi").Value = 0

         If .Fields("importoprelievi").Value < 0 Then .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1 : .Fields("importoprelievi").Value = 0
         If .Fields("importodepositi").Value < 0 Then .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1 : .Fields("importodepositi").Value = 0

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

      'DELLA PARTITA DOPPIA
      With rrcd1
         ' Looks up the link record for the first transaction number in the current sede. The
         ' query text is built by concatenating N_Trans1 and Id_SedeGlobale.
         sql = "select * from partitadoppiaCollegate"
         sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
         sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
         ' Opened with a keyset cursor and pessimistic locking so the record found can be edited
         ' in place and saved with Update.
         .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         ' When no link record exists, a new one is created and Form gets at most the first 100
         ' characters of nome. An existing record keeps its Form.
         If .EOF = True Then
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("Form").Value = Left(nome, 100)
         End If
         ' All four number fields are reset first. On an existing record this clears
         ' NumeroTransazione2 and NumeroTransazione3, and only the first two fields are refilled
         ' from N_Trans1 and N_Trans2 when IsNt reports them set.
         .Fields("numerotransazione").Value = 0
         .Fields("NumeroTransazione1").Value = 0
         .Fields("NumeroTransazione2").Value = 0
         .Fields("NumeroTransazione3").Value = 0
         If IsNt(N_Trans1) = False Then .Fields("numerotransazione").Value = N_Trans1
         If IsNt(N_Trans2) = False Then .Fields("NumeroTransazione1").Value = N_Trans2
         .Update()
         .Close()
      End With

      ' rrcd4 is closed here, so the caller must reopen it before writing more rows through it.
      rrcd4.Close()

      ' Runs after the link record is saved, receiving both transaction numbers and the current
      ' sede.
      P_AggiornaLocoSerie(N_Trans1, N_Trans2, Id_SedeGlobale)

   End Sub

End Module
