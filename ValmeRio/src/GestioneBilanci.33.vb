' Posts a closing transfer into the double-entry journal. Each flagged row of the per-computer
' ChiusuraOng table becomes two balanced transactions in partitadoppia. The first transaction
' reverses the row on its own account against a transit account, keeping the row's reporting
' project. The second takes the amount back out of the transit account and re-posts it on the same
' account under reporting project 10000001. Each pair of numbers is linked in
' partitadoppiaCollegate. The number range used is then passed to P_AggiornaLocoSerie and shown to
' the user. All of this runs on recordsets, a connection and counters held at module level.
Imports ADODB

Partial Module GestioneBilanci

    ''' <summary>
    ''' DataReg is the date written into every generated row. nr_record is updated through ByRef
    ''' with the last number taken. nome is stored as the Form of a newly created link record.
    ''' Check2 chooses which transit account the balancing rows use.
    ''' </summary>
    Public Sub EmptyPd(ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean)
        ' TUTTO IN PRIMA NOTA CON ^PASSAGGIO FINALE
        Errore = False
        ' Starts at 0. It is meant to hold the first transaction number of the run, and that
        ' number becomes the lower bound of the range reported at the end.
        Dim MyNumeroTransazioneIniziale As Integer = 0
        ' The work table is named per computer by appending NomePc. Two workstations therefore
        ' read separate selections.
        NomeTabella = "ChiusuraOng" & NomePc
        ' Only rows whose spunta is non-zero are closed. Unflagged rows are left untouched.
        sql = "select * from " & NomeTabella & " where not spunta = 0"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' With nothing flagged, the routine returns before opening partitadoppia or taking any
        ' transaction number.
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        ' The query is used to get an updatable keyset on partitadoppia. The loop then appends
        ' every new row to this recordset with AddNew.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        Do While Not rrcd0.EOF
            ' Each iteration takes two numbers from AggiornaProgressivoPrimaNota, which fills iii:
            ' this one for the reversal pair and a later one for the re-posting pair.
            AggiornaProgressivoPrimaNota(iii)
            ' nr_record and Sede_Passaggio are refreshed with each number, so after the loop the
            ' caller sees the last number taken.
            nr_record = iii
            Sede_Passaggio = Id_SedeGlobale
            If IsNt(MyNumeroTransazioneIniziale) Then MyNumeroTransazioneIniziale = CInt(iii)
            ' N_Trans1 and N_Trans2 both start on the first number. After the second number is
            ' taken, N_Trans2 moves on to it, and the two are linked below.
            N_Trans1 = iii
            N_Trans2 = iii
            With rrcd4
                ' First row of the reversal pair: the source account, group, project and reporting
                ' project are kept, but the amounts are put on the opposite side.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                ' A badge is copied only for accounts that F_UsaBadge flags, and a contact only
                ' when the source has one and F_Anagrafica accepts the account. Otherwise
                ' idContatto stays 0. Every row repeats these two checks.
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idContatto").Value = 0
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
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
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' Side swap, worked through: a source with importoprelievi = 100 and
                ' importodepositi = 0 gives importodepositi = 100 here. Any source whose prelievi
                ' is not above zero falls to the else branch, which moves its depositi into
                ' prelievi.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importodepositi").Value
                End If
                ' The euro amounts and the DValuta/AValuta pair are swapped by the same rule, each
                ' judged on its own prelievi-side field.
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                ' The ISO code comes from the reporting currency of idprogettorendiconto as set on
                ' this row. The exchange rate is fixed at 1.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1
                ' When IdValuta is 1001, the local-currency amounts are overwritten with the euro
                ' amounts. This keeps the two columns equal for that currency.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
            End With
            ' The finished row is handed to Cn_rcd1Update before the next AddNew starts a new row
            ' on the same recordset.
            Cn_rcd1Update(rrcd4)
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""
                ' Second row of the reversal pair: a transit account, chosen by Check2, that
                ' carries the amounts on the source's own side. This balances the first row (100
                ' in depositi there against 100 in prelievi here).
                If Not Check2 Then
                    .Fields("idconto").Value = F_IdContoTransitorio()
                Else
                    .Fields("idconto").Value = F_IdContoTransitorioE()
                End If
                ' The group is derived from the transit account through Conto_Collegato, not
                ' copied from the source row.
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                ' The project is fixed at 10000001, while idprogettorendiconto still comes from
                ' the source. The pair therefore stays under the source's reporting project.
                .Fields("idprogetto").Value = 10000001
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
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' No swap here. Source prelievi stay prelievi and source depositi stay depositi,
                ' mirroring the first row.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    .Fields("AValuta").Value = 0
                End If
                ' The 1001 check runs twice, before and after the reporting fields are filled.
                ' Both runs copy the same euro values.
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
            ' The second number opens the re-posting pair. It is what N_Trans2 carries into the
            ' link record and into the final range.
            AggiornaProgressivoPrimaNota(iii)
            nr_record = iii
            Sede_Passaggio = Id_SedeGlobale
            ' N_Trans1 already holds the first number from the top of the iteration. It is
            ' replaced by this number only when IsNt accepts its current value.
            If IsNt(N_Trans1) Then N_Trans1 = iii
            N_Trans2 = iii
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""
                .Fields("idContatto").Value = 0
                ' Third row: the transit account again, now with amounts swapped. This takes the
                ' balance out of the transit account that the second row put in.
                If Not Check2 Then
                    .Fields("idconto").Value = F_IdContoTransitorio()
                Else
                    .Fields("idconto").Value = F_IdContoTransitorioE()
                End If
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                ' The project is derived from the transit account through Progetto_Collegato.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                ' From here on, the reporting project is the fixed 10000001 instead of the
                ' source's, which is what moves the amount between reporting projects.
                .Fields("idprogettorendiconto").Value = 10000001
                ' Both branch fields are looked up from the reporting project just assigned. They
                ' must therefore come after the line above, or they would be read from an empty
                ' field.
                .Fields("IdSedeCompetenza").Value = Sede_progetto(.Fields("idprogettorendiconto").Value)
                .Fields("IdSedeAmm").Value = Sede_progetto(.Fields("idprogettorendiconto").Value)
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' Same swap as the first row. With source prelievi 100, this row gets depositi
                ' 100, offsetting the 100 in prelievi on the second row.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importodepositi").Value
                End If
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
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
            ' Fourth row: the source account re-posted with the source's original sides under
            ' reporting project 10000001. It balances the third row and cancels the reversal made
            ' by the first row on this account.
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
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idContatto").Value = 0
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                ' The project comes from Progetto_Collegato on the source account, and both branch
                ' fields come from Sede_progetto of 10000001, as on the third row.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdSedeCompetenza").Value = Sede_progetto(.Fields("idprogettorendiconto").Value)
                .Fields("IdSedeAmm").Value = Sede_progetto(.Fields("idprogettorendiconto").Value)
                ' Unlike the other three rows, the currency here is forced to at least 1001. Any
                ' source IdValuta of 1001 or below is replaced with 1001.
                If rrcd0.Fields("IdValuta").Value > 1001 Then
                    .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                Else
                    .Fields("IdValuta").Value = 1001
                End If

                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' No swap: for source prelievi 100 this row gets prelievi 100, matching the 100 in
                ' depositi on the third row.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    .Fields("AValuta").Value = 0
                End If

                ' When the currency ends up as 1001 (including after the forcing above), the
                ' local-currency amounts equal the euro amounts.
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
            With rrcd1
                ' The link record is found by the first number of the pair and the current branch.
                ' Rerunning for the same number updates the record instead of adding another.
                sql = "select * from partitadoppiaCollegate"
                sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
                sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                ' A new link record gets the branch and the caller's nome, cut to 100 characters
                ' by Left. An existing one keeps its Form.
                If .EOF Then
                    .AddNew()
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("Form").Value = Left(nome, 100)
                End If
                ' All four link numbers are cleared first, so NumeroTransazione2 and
                ' NumeroTransazione3 always end as 0. Each of the other two is written back only
                ' when IsNt rejects the value.
                .Fields("numerotransazione").Value = 0
                .Fields("NumeroTransazione1").Value = 0
                .Fields("NumeroTransazione2").Value = 0
                .Fields("NumeroTransazione3").Value = 0
                ' numerotransazione takes the reversal pair's number and NumeroTransazione1 the
                ' re-posting pair's number, tying the two transactions together.
                If Not IsNt(N_Trans1) Then .Fields("numerotransazione").Value = N_Trans1
                If Not IsNt(N_Trans2) Then .Fields("NumeroTransazione1").Value = N_Trans2
                .Update()
                .Close()
            End With
            ' The next flagged row repeats the whole sequence with two fresh numbers.
            rrcd0.MoveNext()
        Loop
        ' Close_rrcd is called once after the loop, when rrcd0 and rrcd4 are no longer needed.
        Close_rrcd()
        ' The range runs from the first number of the first row to the second number of the last
        ' row. The numbers of every generated transaction fall inside it.
        P_AggiornaLocoSerie(MyNumeroTransazioneIniziale, N_Trans2, Id_SedeGlobale)
        ' The message shows the same range, so the user can find the generated registrations.
        MsgBox("Numeri di registrazione da " & MyNumeroTransazioneIniziale & " a " & N_Trans2)
    End Sub

End Module
