' Posts a closing entry as two linked double-entry transactions and records the link between them.
' The first transaction moves the form-level Euro and importo amounts from the account of the
' current rrcd0 row into a transit account, keeping rrcd0's sede, report project and currency. The
' second moves the same amounts out of the transit account and back to that account, under the
' sede, administrative sede and currency passed in and report project 10000001. Each transaction
' takes its number from iii after AggiornaProgressivoPrimaNota, and the two numbers, held in
' N_TransL1 and N_TransL2, are written to partitadoppiaCollegate at the end. rrcd4 must already be
' open for adding when this is called; it is closed and reopened between the transactions and
' closed again before the link is written.
Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' C_Sede, C_SedeAmm and C_Valuta are only read, and only the second transaction uses them; the
    ''' first takes its sede, administrative sede and currency from rrcd0.
    ''' </summary>
    Private Sub ChiudiAONG(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)

        ' When Euro is unset nothing is posted and no transaction number is drawn.
        If IsNothing.IsNt(Euro) Then Exit Sub
        ' iii, as left by AggiornaProgressivoPrimaNota, becomes the number shared by both rows of
        ' the first transaction.
        AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        ' Inizio is set only while it is unset, whereas Fine always takes the latest number, so
        ' together they span the numbers issued by this form.
        If IsNothing.IsNt(Inizio) Then Inizio = iii
        Fine = iii
        ' N_TransL1 is kept for the partitadoppiaCollegate record written at the end of the
        ' method.
        N_TransL1 = iii
        With rrcd4
            ' First row of the first transaction, the deposit side on the rrcd0 account. rrcd4 is
            ' not opened here, so it must already be open on partitadoppia.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            ' idconto is read into myA and written back after F_UsaBadge, so any change the call
            ' makes to its argument reaches the row; Badge is copied from rrcd0 only when the call
            ' returns True.
            Dim myA = .Fields("idconto").Value
            Dim MYYY = F_UsaBadge(myA)
            .Fields("idconto").Value = myA
            If MYYY = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            ' idContatto starts at 0 and takes rrcd0's contact only if rrcd0 has one and
            ' F_Anagrafica returns True for the account; a null contact on rrcd0 leaves 0 whatever
            ' the account.
            .Fields("idContatto").Value = 0
            Dim MYY As Boolean
            Dim MYAA
            MYY = Not IsNothing.IsNt(rrcd0.Fields("idContatto").Value)
            MYAA = .Fields("idconto").Value
            Dim MYZZ = F_Anagrafica(MYAA)
            .Fields("idconto").Value = MYAA
            If MYY = True And MYZZ = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            ' All four amount columns are cleared before the amounts are set, so nothing carries
            ' over from an earlier row.
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0


            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

            ' Sign normalisation moves a negative amount into the opposite column as a positive
            ' value. For example, Euro = -50 ends as eurodepositi 0 and europrelievi 50, so this
            ' row becomes a withdrawal while the mirror row flips the other way and the pair still
            ' balances.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            ' The same rule is applied to the currency amounts, independently of the euro columns.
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
        ' For IdValuta 1001 the currency amounts are overwritten by the already normalised euro
        ' amounts, so importo has no effect for that currency.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If


        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            ' The report amounts are the currency amounts times the report rate for the row's
            ' currency, date and report project, and TassoCambio stores the inverse. For example,
            ' importodepositi 200 at a rate of 0.5 gives Darerendiconto 100, AvereRendiconto 0 and
            ' TassoCambio 2.
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            ' IsoValuta takes the ISO code of the report project's currency, not the code of the
            ' row's own IdValuta.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With

        ' The finished row is handed to Cn_rcd1Update before the next AddNew starts the balancing
        ' row.
        Cn_rcd1Update(rrcd4)
        With rrcd4
            ' Second row of the first transaction, the withdrawal side on the transit account,
            ' with the same number and amounts.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""

            .Fields("idContatto").Value = 0
            ' Check2 decides which transit account is used; the second transaction repeats the
            ' same choice, so both transactions pass through the same account.
            If (Check2.CheckState = CheckState.Unchecked) Then .Fields("idconto").Value = F_IdContoTransitorio() Else .Fields("idconto").Value = F_IdContoTransitorioE() 'ContoTransitorio
            ' Unlike the first row, the group comes from Conto_Collegato for the transit account,
            ' and idContatto stays 0 on this row.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            Dim myA = .Fields("idconto").Value
            Dim MYYY = F_UsaBadge(myA)
            .Fields("idconto").Value = myA
            If MYYY = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            ' Sede, administrative sede, report project and currency still come from rrcd0, so
            ' both rows of the first transaction are valued at the same rate.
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
            .Fields("importodepositi").Value = 0
            ' This mirrors the first row: importo and Euro go into the withdrawal columns, so the
            ' transaction balances.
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
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With

        Cn_rcd1Update(rrcd4)


        ' Closing rrcd4 ends the first transaction, and its number and sede are then passed to
        ' P_AggiornaLoco.
        rrcd4.Close()
        CreaViewes_14.P_AggiornaLoco(iii, Id_SedeGlobale)


        ' A second number is drawn for the return transaction; Inizio changes only if it is still
        ' unset, while Fine moves on to this number.
        AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNothing.IsNt(Inizio) Then Inizio = iii
        Fine = iii
        ' N_TransL2 keeps this number for the link record.
        N_TransL2 = iii


        sql = "select * from partitadoppia where idtransazione =0"
        ' rrcd4 is reopened on partitadoppia because it was closed above; the rows below are
        ' appended through it with a pessimistic lock.
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        With rrcd4
            ' First row of the second transaction, the deposit side on the transit account, now
            ' using the caller's sede, administrative sede and currency and report project
            ' 10000001.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            If (Check2.CheckState = CheckState.Unchecked) Then .Fields("idconto").Value = F_IdContoTransitorio() Else .Fields("idconto").Value = F_IdContoTransitorioE() 'ContoTransitorio
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            Dim myA = .Fields("idconto").Value
            Dim MYYY = F_UsaBadge(myA)
            .Fields("idconto").Value = myA
            If MYYY = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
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

            ' importo is written only for currencies other than 1001. For 1001 the currency
            ' columns stay 0 until the block below copies in the euro amounts, which gives the
            ' same outcome as in the first transaction.
            If C_Valuta <> 1001 Then .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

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
            ' The rate is looked up for C_Valuta and report project 10000001, so the report
            ' amounts here can differ from those of the first transaction even for the same
            ' importo.
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With


        Cn_rcd1Update(rrcd4)



        With rrcd4
            ' Last row, the withdrawal side on the rrcd0 account, so the transit account nets to
            ' zero across the two transactions.
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""

            .Fields("idconto").Value = rrcd0.Fields("idconto").Value

            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            Dim myA = .Fields("idconto").Value
            Dim MYYY = F_UsaBadge(myA)
            .Fields("idconto").Value = myA
            If MYYY = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            Dim MYY As Boolean
            Dim MYAA
            ' The contact is copied under the same rule as the first row of the first transaction.
            MYY = Not IsNothing.IsNt(rrcd0.Fields("idContatto").Value)
            MYAA = .Fields("idconto").Value
            Dim MYZZ = F_Anagrafica(MYAA)
            .Fields("idconto").Value = MYAA
            If MYY = True And MYZZ = True Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value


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
            .Fields("importodepositi").Value = 0
            ' As on the deposit row, importo is skipped for currency 1001 and replaced by the euro
            ' amounts further down.
            If C_Valuta <> 1001 Then .Fields("importoprelievi").Value = importo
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
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With
        Cn_rcd1Update(rrcd4)


        ' The second transaction is closed and its number passed to P_AggiornaLoco, as for the
        ' first.
        rrcd4.Close()
        CreaViewes_14.P_AggiornaLoco(iii, Id_SedeGlobale)
        With rrcd1
            ' The link record is looked up by the first transaction number and the current sede,
            ' so a repeated call with the same N_TransL1 updates the existing row instead of
            ' adding a duplicate.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' When no row matches, a new one is created and stamped with the sede and the form
            ' name, cut to 100 characters.
            If (.EOF = True) Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Strings.Left(Me.Name, 100)
            End If
            ' Every number column is reset before filling, so NumeroTransazione2 and
            ' NumeroTransazione3 always end as 0 and stale values on an existing row are cleared.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            ' A number is stored only if it is set; an unset N_TransL1 or N_TransL2 leaves its
            ' column at 0.
            If IsNothing.IsNt(N_TransL1) = False Then .Fields("numerotransazione").Value = N_TransL1
            If IsNothing.IsNt(N_TransL2) = False Then .Fields("NumeroTransazione1").Value = N_TransL2

            ' The link row is saved and rrcd1 closed, so nothing stays open after the method
            ' returns.
            .Update()
            .Close()

        End With


    End Sub

End Class
