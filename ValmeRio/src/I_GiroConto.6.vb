' Posts a transfer for the form: one routine books a paired entry into the partitadoppia table,
' and two others save a credit or debit line into a per-computer InserimentoProgetto table.
' AggLgg_Credito gets a new transaction number and writes a row on C_ContoCredito and a matching
' row on C_ContoAppoggio under that number, with the amount on opposite sides. It then refreshes
' linked data and due dates for that number. The two save routines key on the number in
' Numerotransazione_C or Numerotransazione_S plus Sede_Passaggio, updating the row if found and
' adding it otherwise. All three read the same form controls and share fields such as C_Valuta,
' the seat variables and the recordsets rrcd4 and rrcd1.
Partial Friend Class I_GiroConto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Books the credit side of a transfer as two rows sharing one transaction number. The credit
    ''' account row takes the amount as a withdrawal (prelievi) and the support account row takes it
    ''' as a deposit, so the pair balances. Afterwards it shows the number, refreshes through
    ''' P_AggiornaLoco and AggiornaScadenziari, and closes the recordsets via Close_rrcd.
    ''' </summary>
    Private Sub AggLgg_Credito()
        Dim myNTrans_c As Double

        ' Only a non-null project id above 10000001 replaces the credit seat with the project's
        ' own seat; otherwise the existing C_SedeCompetenzaCredito is kept.
        If Not IsNt(C_progetto_Credito) And C_progetto_Credito > 10000001 Then

            C_SedeCompetenzaCredito = Funzioni.Sede_progetto(C_progetto_Credito)

        End If

        ' The value of myNTrans_c after this call becomes the transaction number shown on the form
        ' and written on both rows.
        AggiornaProgressivoPrimaNota(myNTrans_c)

        Numerotransazione_C.Text = myNTrans_c
        ' Both rows are stamped with the global seat, and Salva_RigaCredito later looks rows up by
        ' this same seat.
        Sede_Passaggio = Id_SedeGlobale

        ' The recordset is opened only to append rows with AddNew; nothing it returns is read.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()

        rrcd4.Fields("DataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        '*********** riga credito

        rrcd4.Fields("idconto").Value = C_ContoCredito
        ' Group and project come from the account itself, while idProgettoRendiconto below takes
        ' the project chosen on the form.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = C_ContattoCredito
        ' For badge accounts the badge number replaces the contact, so idContatto is cleared.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_BadgeCredito
            rrcd4.Fields("idContatto").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = C_Valuta

        ' Zeroing all four columns first leaves only one column of each pair filled once the
        ' amount is written.
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0


        ' With currency 1001 the currency column takes V_Euro as well, so both column pairs hold
        ' the same figure; other currencies take V_Valuta for the currency amount.
        If Not C_Valuta = 1001 Then
            rrcd4.Fields("importoprelievi").Value = V_Valuta.Text
            rrcd4.Fields("europrelievi").Value = V_Euro.Text
        Else
            rrcd4.Fields("importoprelievi").Value = V_Euro.Text
            rrcd4.Fields("europrelievi").Value = V_Euro.Text
        End If

        ' A negative amount is moved to the opposite column as a positive number. For example, a
        ' V_Euro of -50 gives europrelievi 0 and eurodepositi 50. Each pair is checked deposits
        ' first, then withdrawals.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If


        ' definito stays 0 unless Check3 is ticked.
        rrcd4.Fields("definito").Value = 0
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields("definito").Value = True


        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("idpagamento").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = myNTrans_c


        rrcd4.Fields("idProgettoRendiconto").Value = C_progetto_Credito
        ' Project ids above 10000001 take their competence seat from F_SedeProgetto; smaller ids
        ' fall back to C_SedeCompetenzaCredito.
        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaCredito
        End If
        ' A missing administrative seat defaults to the competence seat, and the support row below
        ' reuses this value.
        If IsNt(C_SedeAmmCredito) Then C_SedeAmmCredito = C_SedeCompetenzaCredito
        rrcd4.Fields("idsedeamm").Value = C_SedeAmmCredito
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the currency columns are copied from the euro columns after the sign
        ' swaps, keeping both pairs equal.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Saves the credit row before the support row is added on the same recordset.
        rrcd4.Update()
        '*********** riga di appoggio 2

        rrcd4.AddNew()
        rrcd4.Fields("DataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""

        ' The support row has the same dates, description, seat and transaction number as the
        ' credit row, but sits on C_ContoAppoggio with no contact.
        rrcd4.Fields("idconto").Value = C_ContoAppoggio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idContatto").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_BadgeCredito
            rrcd4.Fields("idContatto").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("definito").Value = 0
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields("definito").Value = True


        rrcd4.Fields("Spunta").Value = False
        rrcd4.Fields("Correzione").Value = False
        rrcd4.Fields("idpagamento").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        ' This mirrors the credit row: the amount goes into the deposit columns, so the two rows
        ' carry it on opposite sides.
        If Not C_Valuta = 1001 Then
            rrcd4.Fields("importodepositi").Value = V_Valuta.Text
            rrcd4.Fields("eurodepositi").Value = V_Euro.Text
        Else
            rrcd4.Fields("importodepositi").Value = V_Euro.Text
            rrcd4.Fields("eurodepositi").Value = V_Euro.Text
        End If

        ' Uses the same sign swap as the credit row; here a negative amount ends up as a
        ' withdrawal.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = myNTrans_c
        ' The support row takes the credit row's project, so its competence seat is resolved the
        ' same way.
        rrcd4.Fields("idProgettoRendiconto").Value = C_progetto_Credito


        If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaCredito
        End If


        rrcd4.Fields("idsedeamm").Value = C_SedeAmmCredito

        ' From here on too a failing field assignment or Update goes on to Command1_Click, so the
        ' ledger refresh and due-date update below do not run.
        On Error GoTo 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Update()
        ' Closes rrcd4 once both rows are saved; the number is then shown to the user after the
        ' S_InfoRcdNr text.
        rrcd4.Close()
        MsgBox(S_InfoRcdNr & myNTrans_c)

3:      P_AggiornaLoco(myNTrans_c, Id_SedeGlobale)

        ' Due dates are updated for the new transaction using the seat written on the rows.
        AggiornaScadenziari(myNTrans_c, Sede_Passaggio, False)

        Close_rrcd()


        Exit Sub
' Shows the error text and resumes at label 3, so the refresh, due-date update and Close_rrcd
' still run after a failure caught here.
Err_Rit:
        MsgBox(Err.Description)
        Resume 3
    End Sub


    ''' <summary>
    ''' Saves the credit line into this computer's InserimentoProgetto table, keyed by the number in
    ''' Numerotransazione_C and by Sede_Passaggio. An existing row with that key is overwritten
    ''' field by field; if none exists, one is added. AggLgg_Credito sets that box to the new
    ''' transaction number.
    ''' </summary>
    Private Sub Salva_RigaCredito()

        ' With no transaction number there is no key, so nothing is saved.
        If IsNt(Numerotransazione_C.Text) Then Exit Sub

        If IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
        ' Controlla_stringa(NomePc) gives each computer its own table name; the number goes
        ' through Val so the WHERE clause gets a number.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


        With rrcd1
            ' EOF means no row has this key yet. The key fields are set only on a new row and kept
            ' on an existing one.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If

            .Fields("idsedeamm").Value = C_SedeAmmCredito
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoCredito
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_Valuta
            ' The whole amount is first booked as a deposit on C_ContoCredito.
            .Fields("importodepositi").Value = V_Valuta.Text
            .Fields("eurodepositi").Value = V_Euro.Text

            .Fields("importoprelievi").Value = 0

            .Fields("europrelievi").Value = 0


            ' If either amount is negative, both are negated into the withdrawal columns. For
            ' example, -30 and -30 become withdrawals of 30 and 30, with deposits 0.
            If .Fields("importodepositi").Value < 0 Or .Fields("eurodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Credito
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0
            If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then .Fields("definito").Value = True

            .Fields("idsede").Value = Sede_Passaggio
            .Fields("idprogettoadmin").Value = 0
            .Fields("idProgettoRendiconto").Value = C_progetto_Credito
            ' The counterpart account is the support account, so the line records both sides of
            ' the transfer.
            .Fields("idcontocp").Value = C_ContoAppoggio
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0

            ' The competence seat here is taken directly from C_SedeCompetenzaCredito, with no
            ' project lookup as in AggLgg_Credito.
            .Fields("idsedecompetenza").Value = C_SedeCompetenzaCredito

            .Update()
            .Close()
        End With


    End Sub

    ''' <summary>
    ''' Debit counterpart of Salva_RigaCredito. It does the same keyed update-or-add on the
    ''' per-computer table, but keyed by Numerotransazione_S. It posts on C_ContoDebito with the
    ''' debit project and seats, and books the amount as a withdrawal.
    ''' </summary>
    Private Sub Salva_RigaDebito()

        If IsNt(Numerotransazione_S.Text) Then Exit Sub

        If IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_S.Text) & " and idsede = " & Sede_Passaggio

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)


        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("idsedeamm").Value = C_SedeAmmDebito
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("DataTransazione").Value = Iddate.Text
            .Fields("DataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_ContoDebito
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Descrizione.Text
            .Fields("IdValuta").Value = C_Valuta
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("importoprelievi").Value = V_Valuta.Text
            .Fields("europrelievi").Value = V_Euro.Text

            ' Either amount below zero flips both into the deposit columns. For example, -30 and
            ' -30 become deposits of 30 and 30, with withdrawals 0.
            If .Fields("importoprelievi").Value < 0 Or .Fields("europrelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("importoprelievi").Value = 0
                .Fields("europrelievi").Value = 0
            End If

            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Debito
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0
            If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then .Fields("definito").Value = True

            .Fields("idsede").Value = Sede_Passaggio
            .Fields("idprogettoadmin").Value = 0
            .Fields("idProgettoRendiconto").Value = C_progetto_Debito
            ' As on the credit line, C_ContoAppoggio is the counterpart, so both lines point at
            ' the same support account.
            .Fields("idcontocp").Value = C_ContoAppoggio
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("idsedecompetenza").Value = C_SedeCompetenzaDebito


            .Update()
            .Close()
        End With


    End Sub


End Class
