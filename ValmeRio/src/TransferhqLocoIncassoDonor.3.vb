' Writes two numbered double-entry transactions into the PartitaDoppia table from the form's date,
' description, gross and net amounts and the shared C_ and N_ values, then records that the two
' belong together. Aggiorna_LggIncassoInLoco takes a fresh number from
' AggiornaProgressivoPrimaNota for each transaction and adds balanced credit and debit lines
' through the shared recordset rrcd4. The first transaction credits the account from
' F_AvereIntroitiLocoDonor and debits C_contobanca. It adds a second credit and debit pair when
' that account differs from Id_ContoIntroiti. The second transaction credits C_ContoTransfers and
' debits C_ContoInvio. After each one P_AggiornaLoco gets its number, and a partitadoppiaCollegate
' row finally stores both numbers as read back from the form's text boxes.
Partial Class TransferhqLocoIncassoDonor
    Inherits System.Windows.Forms.Form
#Region "ROUTINE"

    ''' <summary>
    ''' Every ledger line below is built the same way: reset all four amount columns, fill one side,
    ''' move negative amounts to the opposite side, copy the euro columns into the import columns
    ''' for currency 1001, then derive the report-currency amounts. Lines sharing a number must
    ''' balance, so a change to one side's amount needs the same change on its partner line.
    ''' </summary>
    Private Sub Aggiorna_LggIncassoInLoco()

        ' Holds the account id of the line being built, so that F_UsaContatto and F_UsaBadge can
        ' decide whether a contact or a badge goes on that line.
        Dim NumeroRecord As Double
        ' Receives the transaction number from AggiornaProgressivoPrimaNota; it is reused for the
        ' second transaction after the first one is closed.
        Dim Xx As Double
        ' The competence site comes from the project only when a project is set and its id is
        ' above 10000001; otherwise a site that is already set is kept, and an empty one falls
        ' back to the global site.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
        Else
            If IsNt(C_SedeCompetenza) = True Then
                C_SedeCompetenza = Id_SedeGlobale
            End If
        End If

        ' Passes the same date as both bounds, so only that single date is checked against the
        ' project and the global site; on failure nothing has been opened or written yet.
        If ControllaDate(Iddate.Text, Iddate.Text, C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' Id_Progetto is shared state; it is set to the report project here and again before each
        ' line is saved.
        Id_Progetto = C_ProgettoRendiconto
        ' The recordset is opened only as a target for AddNew; every row added below is written
        ' through it.
        TblOutput = "select * from PartitaDoppia where idtransazione = 0"
        ' Only failures up to the first On Error Resume Next reach ErrIncasso, which covers the
        ' Open, the numbering and the first line's fields.
        On Error GoTo ErrIncasso
        ' In ADO, cursor type 1 is keyset and lock type 2 is pessimistic, so each row is locked
        ' while it is edited until Update.
        rrcd4.Open(TblOutput, cn, 1, 2)
        ' The number is drawn before any line is added, and it is shown in
        ' NumerotransazioneIncasso, which feeds the link row at the end.
        AggiornaProgressivoPrimaNota(Xx)
        NumerotransazioneIncasso.Text = Xx
        rrcd4.AddNew()

        ' Every line in both transactions is written with project 10000001, while the real project
        ' goes into idprogettorendiconto.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' First line of the first transaction: the credit side of the income account returned by
        ' F_AvereIntroitiLocoDonor.
        rrcd4.Fields("idconto").Value = F_AvereIntroitiLocoDonor()
        ' The group is looked up from the account just stored, so idconto must be set before this
        ' line.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        NumeroRecord = rrcd4.Fields("idconto").Value
        ' A contact is put on the line only when one is set and the account accepts contacts; the
        ' badge test below runs afterwards and overrides it, clearing the contact.
        If IsNt(C_Contatto) = False Then
            If F_UsaContatto(NumeroRecord) = True Then rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        If F_UsaBadge(NumeroRecord) = True Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' For currency 1001 the import column stays 0 here and is later copied from the euro
        ' column; any other currency takes the gross amount from grossbirr.
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' Credit lines put the net amount in europrelievi and the gross amount in importoprelievi,
        ' so both sides of the posting carry the same two figures.
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Xx ' la variabile viene dall'aggiornamento del progressivo
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        ' From here to the end of the procedure errors are skipped and the next statement runs,
        ' because On Error GoTo is never set again; later failures do not reach ErrIncasso.
        On Error Resume Next
        ' Negative amounts change side. For example, importoprelievi -50 becomes importodepositi
        ' 50 with importoprelievi 0. The deposit check runs first, so a value it moves is already
        ' positive when the withdrawal check runs.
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
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        On Error Resume Next
        ' Dvaluta and Avaluta are cleared on every line before the report amounts are set.
        rrcd4!Dvaluta = 0
        rrcd4!Avaluta = 0
        ' With currency 1001 the import columns mirror the euro columns. For example,
        ' NetTransferred 200 on a credit line gives europrelievi 200, and then importoprelievi 200
        ' as well.
        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi
        If rrcd4!IdValuta = 1001 Then rrcd4!importoprelievi = rrcd4!europrelievi
        ' Report-currency amounts are the import amounts times the rate for the line's currency,
        ' report date and project. For example, a rate of 0.5 on importodepositi 200 gives
        ' Darerendiconto 100.
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        ' The stored exchange rate is the inverse of the report rate, so a rate of 0.5 is saved as
        ' 2.
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        ' Saves the credit line; the debit line that follows gets the same transaction number Xx.
        rrcd4.Update()


        ' Second line of the first transaction: the debit on the bank account, carrying the same
        ' amounts as the credit line.
        rrcd4.AddNew()
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' C_contobanca is the debited account, so gross and net go to the deposit columns below.
        rrcd4.Fields("idconto").Value = C_contobanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        NumeroRecord = rrcd4.Fields("idconto").Value
        If IsNt(C_Contatto) = False Then
            If F_UsaContatto(NumeroRecord) = True Then rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        If F_UsaBadge(NumeroRecord) = True Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' Mirrors the credit line: the gross amount goes to importodepositi unless the currency is
        ' 1001, in which case it is copied from eurodepositi later.
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' The net amount goes in eurodepositi to balance europrelievi on the credit line.
        rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
        rrcd4.Fields("europrelievi").Value = 0


        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Xx ' la variabile viene dall'aggiornamento del progressivo
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto

        ' The same side swap as on the credit line, so a negative entry stays balanced once both
        ' lines have been corrected.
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
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        On Error Resume Next
        rrcd4!Dvaluta = 0
        rrcd4!Avaluta = 0
        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi
        If rrcd4!IdValuta = 1001 Then rrcd4!importoprelievi = rrcd4!europrelievi
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()

        ' The extra pair is written only when Id_ContoIntroiti returns a value that differs from
        ' the donor income account; both lines keep the first transaction's number Xx.
        If F_AvereIntroitiLocoDonor() <> Id_ContoIntroiti() And IsNt(Id_ContoIntroiti()) = False Then
            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' Third line: a credit on Id_ContoIntroiti for the same gross and net amounts.
            rrcd4.Fields("idconto").Value = Id_ContoIntroiti()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idContatto").Value = 0


            NumeroRecord = rrcd4.Fields("idconto").Value

            If IsNt(C_Contatto) = False Then
                If F_UsaContatto(NumeroRecord) = True Then rrcd4.Fields("idContatto").Value = C_Contatto
            End If
            If F_UsaBadge(NumeroRecord) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' Same credit-side filling as the first line: gross to importoprelievi unless the
            ' currency is 1001, and net to europrelievi.
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importoprelievi").Value = grossbirr.Text
            Else
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0


            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = Xx ' la variabile viene dall'aggiornamento del progressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
            On Error Resume Next
            rrcd4!Dvaluta = 0
            rrcd4!Avaluta = 0
            If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi
            If rrcd4!IdValuta = 1001 Then rrcd4!importoprelievi = rrcd4!europrelievi
            rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
            rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
            rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
            rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
            rrcd4.Update()

            ' Fourth line: the debit that balances the third, on the account from
            ' F_DareIntroitiDonor.
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text

            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' Here the sign check runs before IdValuta is set, and the badge is written after the
            ' site fields, but the saved values are the same as on the other lines.
            rrcd4.Fields("idconto").Value = F_DareIntroitiDonor()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0
            NumeroRecord = rrcd4.Fields("idconto").Value
            If IsNt(C_Contatto) = False Then
                If F_UsaContatto(NumeroRecord) = True Then rrcd4.Fields("idContatto").Value = C_Contatto
            End If
            If F_UsaBadge(NumeroRecord) = True Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' Debit side again: gross to importodepositi unless the currency is 1001, and net to
            ' eurodepositi.
            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importodepositi").Value = grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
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


            rrcd4.Fields("IdValuta").Value = C_Valuta_2
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = Xx ' la variabile viene dall'aggiornamento del progressivo
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            Id_Progetto = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If
            On Error Resume Next
            rrcd4!Dvaluta = 0
            rrcd4!Avaluta = 0
            If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi
            If rrcd4!IdValuta = 1001 Then rrcd4!importoprelievi = rrcd4!europrelievi
            rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
            rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
            rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
            rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
            rrcd4.Update()
        End If

        ' Closing ends the first transaction. Its number is reported and passed to P_AggiornaLoco
        ' before Xx is overwritten by the next number.
        rrcd4.Close()
        MsgBox(S_InfoRcdNr() & Xx)
        P_AggiornaLoco(Xx, Id_SedeGlobale)
        ' Draws a second number for the transfer transaction and shows it in Numerotransazione;
        ' the error handler clears this box instead.
        AggiornaProgressivoPrimaNota(Xx)
        Numerotransazione.Text = Xx


        ' Reopens the same target query, because the recordset was closed after the first
        ' transaction.
        TblOutput = "select * from PartitaDoppia where idtransazione = 0"
        rrcd4.Open(TblOutput, cn, 1, 2)


        ' First line of the second transaction: the credit on C_ContoTransfers.
        rrcd4.AddNew()

        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The transfer account takes the credit side, so gross goes to importoprelievi and net to
        ' europrelievi.
        rrcd4.Fields("idconto").Value = C_ContoTransfers
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        NumeroRecord = rrcd4.Fields("idconto").Value
        If IsNt(C_Contatto) = False Then
            If F_UsaContatto(NumeroRecord) = True Then rrcd4.Fields("idContatto").Value = C_Contatto
        End If
        If F_UsaBadge(NumeroRecord) = True Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' For currency 1001 the import amount starts at 0 and is filled from europrelievi before
        ' the rates are applied.
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Xx ' la variabile viene dall'aggiornamento del progressivo
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto

        ' The sign swap and rate steps match the first transaction; errors are already skipped at
        ' this point.
        On Error Resume Next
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
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        On Error Resume Next
        rrcd4!Dvaluta = 0
        rrcd4!Avaluta = 0
        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi
        If rrcd4!IdValuta = 1001 Then rrcd4!importoprelievi = rrcd4!europrelievi
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()

        ' Second line of the second transaction: the debit on C_ContoInvio, balancing the transfer
        ' credit.
        rrcd4.AddNew()


        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The sending account takes the debit side, so gross and net go to the deposit columns.
        rrcd4.Fields("idconto").Value = C_ContoInvio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = 0
        NumeroRecord = rrcd4.Fields("idconto").Value
        If IsNt(C_Contatto) = False Then
            If F_UsaContatto(NumeroRecord) = True Then
                rrcd4.Fields("idContatto").Value = C_Contatto
            End If
        End If
        If F_UsaBadge(NumeroRecord) = True Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' Gross goes to importodepositi unless the currency is 1001, in which case it is copied
        ' from eurodepositi below.
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Xx ' la variabile viene dall'aggiornamento del progressivo
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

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
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        On Error Resume Next
        rrcd4!Dvaluta = 0
        rrcd4!Avaluta = 0
        If rrcd4!IdValuta = 1001 Then rrcd4!importodepositi = rrcd4!eurodepositi
        If rrcd4!IdValuta = 1001 Then rrcd4!importoprelievi = rrcd4!europrelievi
        rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!Avererendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()
        ' Closes the second transaction; its number remains in Xx and in Numerotransazione for the
        ' link row.
        rrcd4.Close()
        Numerotransazione.Text = Xx

' ChkErr resumes here, skipping both postings but still reporting Xx and writing the link row.
L1:
        MsgBox(S_InfoRcdNr() & Xx)

        ' P_AggiornaLoco now gets the second transaction's number, after being called once with
        ' the first.
        P_AggiornaLoco(Xx, Id_SedeGlobale)

        ' The link row ties the two transactions together: numerotransazione holds the first
        ' number and NumeroTransazione1 the second, both read back from the form's text boxes.
        With rrcd3
            sql = "select * from partitadoppiaCollegate"
            .Open(sql, cn, 1, 2)
            .AddNew()
            ' The form name identifies the source of the link and is cut to its first 100
            ' characters.
            .Fields("Form").Value = Strings.Left(Name, 100)
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            ' All number columns start at 0, so an empty text box leaves 0 in the link row instead
            ' of an empty value.
            If IsNt(NumerotransazioneIncasso.Text) = False Then
                .Fields("numerotransazione").Value = NumerotransazioneIncasso.Text
            End If


            If IsNt(Numerotransazione.Text) = False Then
                .Fields("NumeroTransazione1").Value = Numerotransazione.Text
            End If

            .Fields("idsede").Value = Id_SedeGlobale
            .Update()
            .Close()
        End With
        ' Close_rrcd runs only on the normal path; the error path closes rrcd4 itself.
        Close_rrcd()

        Exit Sub
' Reached only for failures raised before the first On Error Resume Next.
ErrIncasso:
        MsgBox(Err.Description)
        ' State 0 means the ADO recordset is closed, and EditMode 0 means no edit is pending; a
        ' pending AddNew is cancelled so the row being built is not saved.
        If rrcd4.State <> 0 Then
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' No line was written yet; the empty transfer number tells Command1_Click to stop.
        Numerotransazione.Text = ""
        Exit Sub
' No On Error GoTo in this procedure points at this label; it shows the error and resumes at L1.
ChkErr:
        MsgBox(Err.Description)
        Resume L1
    End Sub

#End Region


End Class
