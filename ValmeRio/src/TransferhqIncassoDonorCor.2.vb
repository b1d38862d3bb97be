' Posts a donor income transfer entered on the form as double-entry lines in the partitadoppia
' table. It then records in partitadoppiaCollegate which transaction numbers belong together.
' Aggiorna_Lgg validates the project and the date, takes or allocates a transaction number, and
' deletes any lines already stored under the form's numbers. It then adds each new line through
' rrcd4 with the same field set-up, sign normalisation and report-currency conversion. Depending
' on the accounts and on currency code 1001, it writes between two and six lines under one or two
' numbers. After the lines are written, or after an error, control reaches the link step, which
' closes the recordsets through Close_rrcd and calls P_AggiornaLoco.
Imports ADODB
Partial Class TransferhqIncassoDonorCor
    Inherits Form

    ''' <summary>
    ''' All input comes from form controls (Iddate, Description, Grossbirr, NetTransferred, Check2
    ''' and the two number boxes) and from the form-level values C_ProgettoRendiconto, C_Valuta_2,
    ''' C_contobanca, C_Contatto, C_SedeCompetenza and C_SedeAmm. The results are the rows written
    ''' and the numbers left in NumerotransazioneIncasso and Numerotransazione. A later call reuses
    ''' those numbers, so a second posting deletes and rewrites the same transactions instead of
    ''' adding new ones.
    ''' </summary>
    Private Sub Aggiorna_Lgg()
        Dim IdTransazione As String
        Dim ImportoTransazione As Double
        Dim N_IdTransazione As Double
        Dim xContatto As Double


        Dim SommareDeposito As Double
        Dim SommareDepositoEuro As Double
        Dim SommaPrelievo As Double
        Dim SommaPrelievoEuro As Double
        Dim DifferenzaTransazione As Double
        Dim CodiceValuta As String
        Dim ImportoTransazioneImmesso As Boolean
        Dim SommareCassa As Double
        Dim IdIntroitiDonor As Double
        Dim N2 As Double
        Dim Importo1 As Double
        Dim CCr As Double
        Dim CColleg As Double
        Dim SommaRitenutaVal As Double

        Dim SommaIvaVal As Double

        Dim SommaImponibile As Double

        Dim Sconta, IvaInd, IdContoservizio, IdContoservizioAper As Double

        Dim FlagVersamento As Double

        Dim SommaInteressi As Double
        Dim SommaInteressiVal As Double
        Dim SpeseBonifico As Double
        Dim Buongiorno As Double
        ' rs22 only ever refers to the form's rrcd3 recordset, which the link step opens on
        ' partitadoppiaCollegate.
        Dim rs22 As Recordset

        Dim contaberr As Double


        ' When IsNothing.IsNt flags the project, nothing is posted and the focus goes to the
        ' project picker. No error handler is active until the first On Error further down.
        ' Failures before that point propagate to the caller, such as CDate on an unparsable
        ' Iddate.Text in the date check or a Grossbirr text the field cannot take.
        If IsNothing.IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Project ids above 10000001 carry their own competence site, fetched with
        ' Funzioni.Sede_progetto. For 10000001 or lower, C_SedeCompetenza keeps whatever value it
        ' already held, and every line below stores that value.
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then C_SedeCompetenza = Funzioni.Sede_progetto(C_ProgettoRendiconto)

        ' The same date is passed as both bounds, so ControllaDate judges the single posting date
        ' against the project and the passage site.
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, VariabiliComuni.Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' VariabiliComuni.Id_Progetto is shared state. It is set here and again before each line
        ' is saved, always to the same project.
        VariabiliComuni.Id_Progetto = C_ProgettoRendiconto


' This is the allocation loop. When the incasso box is flagged, AggiornaProgressivoPrimaNota
' supplies Buongiorno and the number is written back into the box. A filled box is reused as it
' stands, so posting again overwrites the same transaction. The jump below repeats the step until
' IsNothing.IsNt no longer flags Buongiorno.
Reinizio:
        If IsNothing.IsNt(NumerotransazioneIncasso.Text) Then
            AggiornaProgressivoPrimaNota(Buongiorno)
            NumerotransazioneIncasso.Text = Buongiorno
        Else
            Buongiorno = CDbl(NumerotransazioneIncasso.Text)
        End If

        If IsNothing.IsNt(Buongiorno) Then GoTo Reinizio

        ' N_Badge is refreshed only when a contact is set. Without one, lines on badge accounts
        ' take whatever N_Badge already held.
        If IsNothing.IsNt(C_Contatto) = False Then N_Badge = F_Badge(C_Contatto)


        ' Deleting before inserting makes the posting repeatable. Lines saved earlier under the
        ' incasso number are removed, and so are those under the second number when its box is not
        ' flagged, so the lines added below replace them instead of doubling them. The deletes
        ' match numerotransazione alone, so they remove lines of that number at every idsede.
        TblOutput = "delete from partitadoppia where numerotransazione  =" & Buongiorno
        EseguiSqlComm(TblOutput)
        If IsNothing.IsNt(Numerotransazione.Text) = False Then
            TblOutput = "delete from partitadoppia where numerotransazione  =" & Val(Numerotransazione.Text)
            EseguiSqlComm(TblOutput)
        End If
        ' rrcd4 is used only to receive new rows through AddNew and Update. The idtransazione = 0
        ' filter limits what it loads before that.
        TblOutput = "select * from partitadoppia where idtransazione  =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Writing the number back normalises the box to its numeric value. For example, a typed
        ' "0042" becomes "42", the same value the link step later reads with Val.
        NumerotransazioneIncasso.Text = Buongiorno


        ' The first line is the credit on the account returned by F_AvereIntroitiDonor. Its
        ' amounts sit on the withdrawal side: the local amount from Grossbirr goes to
        ' importoprelievi and the NetTransferred amount goes to europrelievi.
        rrcd4.AddNew()
        ' per compatibilita con Iip
        rrcd4.Fields("idprogetto").Value = 10000001
        ' The three dates all come from the same Iddate text that passed ControllaDate. DataReport
        ' also selects the rate used for the report amounts below.
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_AvereIntroitiDonor()

        ' IdGruppo is derived from the account through Conto_Collegato, so it must be set after
        ' idconto.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0

        ' A contact is stored only on accounts for which F_UsaContatto is true. On accounts for
        ' which F_UsaBadge is true, the badge number is stored and idContatto goes back to 0, so
        ' the badge wins when both hold. The same rule is repeated for every line below.
        IdIntroitiDonor = rrcd4.Fields("idconto").Value
        If IsNothing.IsNt(C_Contatto) = False Then
            If F_UsaContatto(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = C_Contatto
            End If
        End If
        If F_UsaBadge(IdIntroitiDonor) = True Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        ' All four amount fields are zeroed first, so the sign moves below start from known values
        ' on the fresh row.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' For currency code 1001 the local amount starts at 0 and is later copied from the euro
        ' fields. For other currencies it comes from Grossbirr.Text, which must be convertible to
        ' the field's type.
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        rrcd4.Fields("eurodepositi").Value = 0

        rrcd4.Fields("europrelievi").Value = NetTransferred.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        ' Every line in this sub is saved with Definito = True and Correzione = 0, and Spunta
        ' copies the Check2 state.
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
        ' numerotransazione is what the deletes at the start match. The link step instead matches
        ' the number together with the passage site stored in idsede.
        rrcd4.Fields("numerotransazione").Value = Buongiorno
        ' idprogettorendiconto holds the chosen project, while idprogetto is fixed at 10000001 on
        ' every line. The rate and the report currency below are looked up by
        ' idprogettorendiconto.
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        ' From here on, a failing field assignment, rate lookup or Update jumps to the error
        ' block at the end, which shows the message and stops the posting of further lines.
        On Error GoTo ErrDescrizione
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        On Error GoTo ErrDescrizione
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' A negative amount moves to the opposite side as a positive one, so each side ends
        ' non-negative. For example, NetTransferred = -250 leaves europrelievi at 0 and
        ' eurodepositi at 250, turning this credit into a debit. The euro pair is handled before
        ' the importo pair, and in each pair the second check can only fire when the first did
        ' not.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        ' For currency code 1001 the importo fields are overwritten with the euro fields, so both
        ' pairs hold the same amounts. For example, europrelievi 100 gives importoprelievi 100
        ' whatever Grossbirr held.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If


        ' Report amounts are the importo sides times the rate F_TassoRendiconto gives for the
        ' line's currency, report date and project, and TassoCambio stores its inverse. For
        ' example, importoprelievi 5000 at rate 0.02 gives AvereRendiconto 100, Darerendiconto 0
        ' and TassoCambio 50. The rate is looked up three times with the same arguments.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' IsoValuta holds the code of the project's report currency, which can differ from the
        ' line's own currency in IdValuta.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        ' Update saves the line. On a failure the handler shows the message and jumps to the link
        ' step, so lines already saved stay in the table.
        rrcd4.Update()

        ' This block runs when the income account from Id_ContoIntroiti differs from the donor
        ' credit account and is not flagged as empty. The same credit is then repeated on
        ' Id_ContoIntroiti and balanced by a debit of equal amounts on F_DareIntroitiDonor, all
        ' under the incasso number.
        If F_AvereIntroitiDonor() <> Id_ContoIntroiti() And IsNothing.IsNt(Id_ContoIntroiti()) = False Then

            rrcd4.AddNew()
            ' per compatibilita con Iip
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' This is the same set-up as the first line, with Id_ContoIntroiti as the account. The
            ' contact and badge rules are evaluated again for this account.
            rrcd4.Fields("idconto").Value = Id_ContoIntroiti()

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0

            IdIntroitiDonor = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(C_Contatto) = False Then
                If F_UsaContatto(IdIntroitiDonor) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If
            If F_UsaBadge(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            If C_Valuta_2 <> 1001 Then
                ' The amounts match the first line exactly, so the same credit appears on both
                ' accounts.
                rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            rrcd4.Fields("eurodepositi").Value = 0

            rrcd4.Fields("europrelievi").Value = NetTransferred.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = Buongiorno
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            On Error GoTo ErrDescrizione
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo ErrDescrizione
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Update()

            ' This mirrors the credit above: Grossbirr goes to importodepositi and NetTransferred
            ' to eurodepositi, so this line and the one on Id_ContoIntroiti offset each other.
            rrcd4.AddNew()
            ' per compatibilita con Iip
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' F_DareIntroitiDonor gives the debit account that takes the offsetting amounts.
            rrcd4.Fields("idconto").Value = F_DareIntroitiDonor()

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idContatto").Value = 0

            IdIntroitiDonor = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(C_Contatto) = False Then
                If F_UsaContatto(IdIntroitiDonor) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If
            If F_UsaBadge(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importodepositi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text

            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = Buongiorno
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            On Error GoTo ErrDescrizione
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo ErrDescrizione
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Update()


        End If



        ' The bank line debits C_contobanca with NetTransferred. For currency code 1001 it is the
        ' last line and the whole posting stays under the incasso number. Otherwise it is followed
        ' by a second transaction under a separate number.
        If C_Valuta_2 = 1001 Then
            rrcd4.AddNew()
            ' per compatibilita con Iip
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' The contact and badge rules are applied to the bank account as to every other line.
            rrcd4.Fields("idconto").Value = C_contobanca
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0

            IdIntroitiDonor = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(C_Contatto) = False Then
                If F_UsaContatto(IdIntroitiDonor) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If
            If F_UsaBadge(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' Inside this branch C_Valuta_2 is 1001, so importodepositi starts at 0 and receives
            ' the eurodepositi amount from the copy below.
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importodepositi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            ' This debit of NetTransferred offsets the donor credit of the first line. In this
            ' branch no lines are written under a number typed in Numerotransazione, although the
            ' link step still records it.
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = Buongiorno
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo ErrDescrizione
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Update()


        Else
            ' This is the bank debit for other currencies: Grossbirr goes to importodepositi and
            ' NetTransferred to eurodepositi. The 1001 copy below does not apply here, so the two
            ' amounts stay independent.
            rrcd4.AddNew()
            ' per compatibilita con Iip
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_contobanca
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0

            IdIntroitiDonor = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(C_Contatto) = False Then
                If F_UsaContatto(IdIntroitiDonor) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If
            If F_UsaBadge(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' Within this branch C_Valuta_2 is never 1001, so the local amount always comes from
            ' Grossbirr.
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importodepositi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text

            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = Buongiorno
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo ErrDescrizione
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Update()

            ' The user is told the incasso number before the second number is taken.
            MsgBox(S_InfoRcdNr & Buongiorno)
            ' Clearing Buongiorno keeps the incasso number from carrying over into the second
            ' transaction. The loop then takes the number from the Numerotransazione box, or
            ' allocates one through AggiornaProgressivoPrimaNota and writes it into the box. The
            ' allocation repeats while IsNothing.IsNt flags it.
            Buongiorno = 0
VaiNumerotransazione:
            If IsNothing.IsNt(Numerotransazione.Text) Then
                AggiornaProgressivoPrimaNota(Buongiorno)
                Numerotransazione.Text = Buongiorno
            Else
                Buongiorno = CDbl(Numerotransazione.Text)
            End If

            If IsNothing.IsNt(Buongiorno) Then GoTo VaiNumerotransazione

            ' This is the first line of the second transaction, a credit on the account from
            ' F_ContoTransfers. It carries Grossbirr and NetTransferred on the withdrawal side
            ' under the second number.
            rrcd4.AddNew()
            ' per compatibilita con Iip
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text

            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = F_ContoTransfers()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0

            IdIntroitiDonor = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(C_Contatto) = False Then
                If F_UsaContatto(IdIntroitiDonor) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If
            If F_UsaBadge(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            ' C_Valuta_2 is never 1001 here, so importoprelievi always takes Grossbirr, and the
            ' sign moves below still apply if it is negative.
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text
            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = Buongiorno
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            On Error GoTo ErrDescrizione
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo ErrDescrizione
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Update()

            ' This is the balancing debit on the account from F_ContoInvii, with the same amounts
            ' on the deposit side. Together with the F_ContoTransfers line it makes the second
            ' number's two lines offset.
            rrcd4.AddNew()
            ' per compatibilita con Iip
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text

            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0

            IdIntroitiDonor = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(C_Contatto) = False Then
                If F_UsaContatto(IdIntroitiDonor) = True Then
                    rrcd4.Fields("idContatto").Value = C_Contatto
                End If
            End If
            If F_UsaBadge(IdIntroitiDonor) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' As above, this check is always true in this branch, so Grossbirr fills
            ' importodepositi.
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importodepositi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = Buongiorno
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            VariabiliComuni.Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo ErrDescrizione
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


            rrcd4.Update()
        End If

' The link step is reached both after normal posting and from the error block. A line left
' unsaved by an error is dropped, so that Close_rrcd can close rrcd4.
Aggtransazionicp:
        ' Errors are ignored from here on, so the link row, Close_rrcd and both P_AggiornaLoco
        ' calls are attempted even when one of them fails. The handler cannot be entered again
        ' either.
        On Error Resume Next
        rrcd4.CancelUpdate()

        ' rs22 and rrcd3 are the same recordset, so the Close below also closes rrcd3. The link
        ' row is found by the incasso number, read with Val, together with the passage site.
        rs22 = rrcd3
        sql = "select * from partitadoppiaCollegate where numerotransazione = " & Val(NumerotransazioneIncasso.Text) & " and idsede = " & VariabiliComuni.Sede_Passaggio
        rs22.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When no link row exists, one is added. An existing row is overwritten, so posting again
        ' keeps a single link row for that number and site.
        If rs22.EOF Then
            rs22.AddNew()
        End If
        ' All four number fields are reset first and then filled from the boxes, not from
        ' Buongiorno. NumeroTransazione2 and NumeroTransazione3 always stay 0 here. When
        ' IsNothing.IsNt flags the Numerotransazione box, NumeroTransazione1 also stays 0.
        rs22.Fields("numerotransazione").Value = 0
        rs22.Fields("NumeroTransazione1").Value = 0
        rs22.Fields("NumeroTransazione2").Value = 0
        rs22.Fields("NumeroTransazione3").Value = 0
        If IsNothing.IsNt(NumerotransazioneIncasso.Text) = False Then rs22.Fields("numerotransazione").Value = NumerotransazioneIncasso.Text
        If IsNothing.IsNt(Numerotransazione.Text) = False Then rs22.Fields("NumeroTransazione1").Value = Numerotransazione.Text

        rs22.Fields("idsede").Value = VariabiliComuni.Sede_Passaggio
        ' With errors ignored, a failing Update leaves the link row unsaved and shows no message.
        rs22.Update()
        rs22.Close()
        ' Only the local reference is cleared. rrcd3 itself was already closed by the line above.
        rs22 = Nothing


        ' Close_rrcd runs after the link row is saved. P_AggiornaLoco is then called for each of
        ' the two numbers with the passage site, including when the Numerotransazione box holds
        ' nothing.
        Close_rrcd()
        P_AggiornaLoco(NumerotransazioneIncasso.Text, VariabiliComuni.Sede_Passaggio)
        P_AggiornaLoco(Numerotransazione.Text, VariabiliComuni.Sede_Passaggio)

        Exit Sub
ErrDescrizione:
        ' The handler reports the error and resumes at the link step, so a partial posting is
        ' still linked and the recordsets are still closed. Lines saved before the error are not
        ' removed.
        MsgBox(Err.Description)
        Resume Aggtransazionicp

    End Sub


End Class
