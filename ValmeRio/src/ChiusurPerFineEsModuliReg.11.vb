' Posts the charges balance of the current rrcd0 record as two double-entry transactions in the
' partitadoppia table. Each transaction is a pair of rows with equal amounts on opposite sides:
' one row on rrcd0's own account and group, the other on the counter account C_CreditOaOng. The
' first pair is charged to project C_progetto with rrcd0's account on the withdrawal side. The
' second pair repeats it under the fixed project 10000001 with the sides swapped. rrcd0 must
' already sit on a record, and rrcd4 must be closed on entry because it is opened here and closed
' at the end.
Partial Module ChiusurPerFineEsModuliReg

    ''' <summary>
    ''' C_Comp fills both IdSedeCompetenza and IdSedeAmm on every row and C_Valuta1 sets the
    ''' currency of all four rows. C_progetto tags only the first pair, and C_CreditOaOng is the
    ''' counter account of both pairs.
    ''' </summary>
    Public Sub RegistraOneriaOng(C_Comp As Double, C_Amm As Double, C_progetto As Double, C_Valuta1 As Double, C_CreditOaOng As Double)
        On Error GoTo Errore_Handler

        ' After this call iii is written as numerotransazione on both rows of the first pair; the
        ' same call is repeated before the second pair is built.
        AggiornaProgressivoPrimaNota(iii)
        Sede_Passaggio = Id_SedeGlobale
        ' N_TransRR1 is assigned only when IsNt holds for it, whereas N_TransRR2 is overwritten
        ' with each new iii, here and again before the second pair.
        If IsNt(N_TransRR1) Then N_TransRR1 = iii
        N_TransRR2 = iii
        ' The recordset serves only as the target for AddNew: all four rows are built on it and
        ' handed to Cn_rcd1Update, and it stays open until the Close near the end.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        '*******************************Report TF CDL
        '*******************************Report TF Oneri 
        Dim tsaldo, importotransazione, TassoCambio As Double
        Dim lainner As String
        tsaldo = 0
        ' The same tsaldo goes on all four rows, and its sign decides which column it lands in on
        ' each row.
        tsaldo = rrcd0.Fields("SaldoOneriE").Value
        lainner = ChiusurPerFineEs.DescrEcaOng.Text
        lainner = lainner & " " & rrcd0.Fields("Titolobreve").Value
        ' The description joins the DescrEcaOng text, a space and the record's Titolobreve, keeps
        ' at most the first 60 characters, and is shared by all four rows.
        lainner = Left(lainner, 60)
        'Scrittura metà partita oneri per CDL
        If Not IsNt(tsaldo) Then
            With rrcd4
                ' First row of the first pair: rrcd0's account and group, project C_progetto, with
                ' the balance entered as a withdrawal.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = lainner
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = 1
                .Fields("idprogettorendiconto").Value = C_progetto
                .Fields("IdValuta").Value = C_Valuta1
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("IdGruppo").Value = rrcd0.Fields("idGruppo").Value
                ' Badge is copied from rrcd0 only when F_UsaBadge returns True for the account
                ' just set; otherwise the field keeps whatever AddNew gave it.
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("idContatto").Value = 0
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 1
                ' The amount columns are zeroed first, so the sign checks below see only the
                ' balance written next.
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0

                ' Both the currency amount and the euro amount start as tsaldo on the withdrawal
                ' side.
                .Fields("importoprelievi").Value = tsaldo
                .Fields("europrelievi").Value = tsaldo

                ' These four checks move a negative amount to the opposite column as a positive
                ' value, so no amount column stays negative. For example, tsaldo = -250 ends with
                ' ImportoDepositi and EuroDepositi at 250 and both withdrawal columns at 0, while
                ' tsaldo = 250 stays as a 250 withdrawal.
                If .Fields("EuroPrelievi").Value < 0 Then
                    .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * -1
                    .Fields("EuroPrelievi").Value = 0
                End If
                If .Fields("EuroDepositi").Value < 0 Then
                    .Fields("Europrelievi").Value = .Fields("EuroDepositi").Value * -1
                    .Fields("EuroDepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * -1
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * -1
                    .Fields("ImportoDepositi").Value = 0
                End If
                ' For currency 1001 the currency columns are overwritten with the euro columns, so
                ' both sets match after the sign checks.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If

                ' The rate is this row's currency total over its euro total. Both start from
                ' tsaldo, so 250 / 250 gives 1, rounded to six decimals, and this one value is
                ' stored on all four rows.
                importotransazione = (.Fields("importoDepositi").Value + .Fields("importoprelievi").Value) / (.Fields("eurodepositi").Value + .Fields("europrelievi").Value)
                TassoCambio = System.Math.Round(importotransazione, 6)
                .Fields("TassoCambio").Value = TassoCambio
                .Fields("IsoValuta").Value = .Fields("IsoValuta").Value
                ' Darerendiconto and AvereRendiconto copy the deposit and withdrawal amounts as
                ' they stand after sign normalisation and the 1001 copy.
                .Fields("Darerendiconto").Value = .Fields("importoDepositi").Value
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value
            End With
            ' The completed row is handed to Cn_rcd1Update, and the next AddNew builds a new row
            ' on the same open recordset.
            Cn_rcd1Update(rrcd4)

            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Scrittura metà partita oneri per CDL
            With rrcd4
                ' Counter row of the first pair, with the same date, description, site and
                ' project. It uses account C_CreditOaOng, takes its group from Conto_Collegato,
                ' and puts tsaldo on the deposit side to balance the row above.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = lainner
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = 1
                .Fields("idprogettorendiconto").Value = C_progetto
                .Fields("IdValuta").Value = C_Valuta1
                .Fields("idconto").Value = C_CreditOaOng
                .Fields("IdGruppo").Value = Conto_Collegato(C_CreditOaOng)
                .Fields("idContatto").Value = 0
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("idContatto").Value = 0
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("europrelievi").Value = 0
                ' With the withdrawal columns zeroed, a positive tsaldo stays a deposit and a
                ' negative one flips to a withdrawal, so for any nonzero tsaldo this row lands on
                ' the side opposite the first row. For example, -250 becomes europrelievi 250.
                .Fields("importodepositi").Value = tsaldo
                .Fields("eurodepositi").Value = tsaldo
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * -1
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * -1
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                ' TassoCambio is not recomputed for this row; it is the ratio taken from the first
                ' row.
                .Fields("TassoCambio").Value = TassoCambio
                .Fields("IsoValuta").Value = .Fields("IsoValuta").Value
                .Fields("Darerendiconto").Value = .Fields("importoDepositi").Value
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value
            End With
            Cn_rcd1Update(rrcd4)

            '*******************************Report TF CDA
            '*******************************Report TF CDA
            '*******************************Report TF CDA
            '*******************************Report TF CDA
            AggiornaProgressivoPrimaNota(iii)
            ' Second pair: the progressivo call above and these assignments repeat the counter
            ' updates from the start, and both new rows are added to the same still-open rrcd4.
            Sede_Passaggio = Id_SedeGlobale
            If IsNt(N_TransRR1) Then N_TransRR1 = iii
            N_TransRR2 = iii
            'Scrittura metà partita oneri
            With rrcd4
                ' Same account and group as the first row, but with the fixed idprogettorendiconto
                ' 10000001 and tsaldo on the deposit side, which reverses the first pair.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = lainner
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = 1
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdValuta").Value = C_Valuta1
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("IdGruppo").Value = rrcd0.Fields("idGruppo").Value
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("idContatto").Value = 0
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                .Fields("importoprelievi").Value = 0

                .Fields("importodepositi").Value = tsaldo
                .Fields("eurodepositi").Value = tsaldo

                If .Fields("EuroPrelievi").Value < 0 Then
                    .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * -1
                    .Fields("EuroPrelievi").Value = 0
                End If
                If .Fields("EuroDepositi").Value < 0 Then
                    .Fields("Europrelievi").Value = .Fields("EuroDepositi").Value * -1
                    .Fields("EuroDepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * -1
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * -1
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If

                ' The rate from the first row is reused here as well.
                .Fields("TassoCambio").Value = TassoCambio
                .Fields("IsoValuta").Value = .Fields("IsoValuta").Value
                .Fields("Darerendiconto").Value = .Fields("importoDepositi").Value
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value
            End With
            Cn_rcd1Update(rrcd4)

            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Contropocazione di questa di cui sopra
            'Scrittura metà partita oneri
            With rrcd4
                ' Counter row of the second pair: C_CreditOaOng takes tsaldo as a withdrawal,
                ' mirroring the row above so that this pair balances too.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = lainner
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = 1
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdValuta").Value = C_Valuta1
                .Fields("idconto").Value = C_CreditOaOng
                .Fields("IdGruppo").Value = Conto_Collegato(C_CreditOaOng)
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("idContatto").Value = 0
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("europrelievi").Value = 0
                ' The withdrawal columns are reset to 0 just above, so a negative tsaldo flips
                ' cleanly into eurodepositi and ImportoDepositi through the checks below.
                .Fields("importoprelievi").Value = tsaldo
                .Fields("europrelievi").Value = tsaldo
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * -1
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * -1
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("TassoCambio").Value = TassoCambio
                .Fields("IsoValuta").Value = .Fields("IsoValuta").Value
                .Fields("Darerendiconto").Value = .Fields("importoDepositi").Value
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value
            End With
            ' When IsNt holds for tsaldo none of the four rows is added. The progressivo call and
            ' counter updates at the start have already run in either case.
            Cn_rcd1Update(rrcd4)

        End If

        TassoCambio = 0
        ' rrcd4 is closed on both paths, so a later call can Open it again.
        rrcd4.Close()
        Exit Sub
Errore_Handler:
        ' The error text is shown, then Resume Next continues at the statement after the one that
        ' failed. For example, a failing Cn_rcd1Update still lets the next row be built and saved.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
