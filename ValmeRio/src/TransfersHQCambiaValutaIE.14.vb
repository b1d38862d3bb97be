' Books a currency change between two projects as four rows in partitadoppia, written through
' rrcd4 as two balancing pairs. The first pair shares one transaction number, shown in
' NumeroTransazioneGcC. It moves the gross amount in the receiving currency C_ValutaC for project
' C_progetto_Crendiconto_C. One side is the account returned by F_ContoPrestitiAProgetti and the
' other is the account read from TabellaContiUtiliTransfersHq. The second pair takes a new number,
' shown in NumeroTransazioneGcS, and moves AmountInCurrency in the sending currency C_ValutaSC for
' project C_ProgettoRendiconto, with the two accounts in swapped roles. After the last row, or
' after any error, the recordsets are closed and P_AggiornaLoco runs with whichever transaction
' number is held at that point.
Imports System.Data.OleDb
Imports ADODB


Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    Private Sub AggLgg_CambioStorni()
        'agg TRASFERIMENTO 
        Dim Numero_TransazioneGC1 As Double

        ' A transfer from a project to itself books nothing.
        If C_progetto_Crendiconto_C = C_ProgettoRendiconto Then Exit Sub

        ' From here on a failing statement jumps to Errore, which shows the message and closes
        ' the recordsets.
        On Error GoTo Errore
        rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim Conto1 As Double
        Dim Conto2 As Double


        ' The field is read without an EOF check, so a missing row with id 1 raises an error that
        ' goes to Errore before any number is taken.
        Conto1 = rrcd0!idconto
        rrcd0.Close()

        ' Conto2 takes the withdrawal in the first pair and the deposit in the second, while
        ' Conto1 does the reverse.
        Conto2 = F_ContoPrestitiAProgetti()

        ' Only project ids above 10000001 look up their office. Otherwise C_SedeCompetenza_C keeps
        ' whatever it held before.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then

            ' The rows written here never use C_SedeCompetenza_C. SalvaRiga and SalvaRigaOneri
            ' write it as IdSedeCompetenza in their own rows.
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)

        End If


        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then

            ' C_SedeC is the fallback office for all four rows below whenever their
            ' idprogettorendiconto is 10000001 or lower. SalvaRigaS also writes it as its office
            ' of competence.
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        End If

        ' C_received becomes the euro amount of the first and fourth rows. A non-numeric
        ' NetTransferred makes CDec fail here, and control goes through Errore to Fine.
        C_received = CDec(Me.NetTransferred.Text)

        Id_Progetto = C_progetto_Crendiconto_C

        ' A non-numeric rate stops here, before a transaction number is taken, so no line is
        ' written.
        If Not IsNumeric(Me.ExchangeRate_C.Text) Then Exit Sub
        ' Both rows of the first pair share the number obtained here, and a second call further
        ' down numbers the second pair.
        AggiornaProgressivoPrimaNota(Numero_TransazioneGC1)
        Me.NumeroTransazioneGcC.Text = Numero_TransazioneGC1

        ' The number is read back from the text box, so the stored value matches what the form
        ' shows.
        Numero_TransazioneGC1 = CDbl(Me.NumeroTransazioneGcC.Text)


        'Add VALUTA LOCALE

        TblOutput = "select * from partitadoppia where idtransazione =0"

        ' This recordset is used only to add rows. All four lines are added through it.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' First row: a withdrawal on Conto2 for project C_progetto_Crendiconto_C in the receiving
        ' currency.
        rrcd4.AddNew()
        ' All four rows carry 10000001 as idprogetto. The project each row belongs to is held only
        ' in idprogettorendiconto.
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Me.Iddate.Text
        rrcd4("dataFattura").Value = Me.Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = Conto2
        ' IdGruppo is derived from the idconto set on the line above, so idconto must be assigned
        ' first.
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4("DataReport").Value = Me.Iddate.Text
        rrcd4("DataFattura").Value = Me.Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0

        ' For currency 1001 the gross amount goes into the euro column only. It is copied into the
        ' local columns further down.
        If C_ValutaC <> 1001 Then
            ' For other currencies the local column takes the gross amount and the euro column
            ' takes the net amount from NetTransferred.
            rrcd4("importoprelievi").Value = grossbirr.Text
            rrcd4("europrelievi").Value = C_received
        Else
            rrcd4("importoprelievi").Value = 0
            rrcd4("europrelievi").Value = grossbirr.Text
        End If

        ' Negative amounts move to the opposite column as positives. For example, importoprelievi
        ' -50 becomes importodepositi 50 and importoprelievi 0. Deposits are checked before
        ' withdrawals, so a value that was just moved is already positive and is not moved back.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If

        ' IdValuta is set after the sign checks but before the currency 1001 test further down,
        ' which reads this field rather than C_ValutaC.
        rrcd4("IdValuta").Value = C_ValutaC
        rrcd4("Definito").Value = True
        rrcd4("idsede").Value = Id_SedeGlobale

        rrcd4("numerotransazione").Value = Numero_TransazioneGC1

        rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C

        ' The office of competence comes from the project when the id is above 10000001, and from
        ' C_SedeC otherwise.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            ' The lookup uses F_SedeProgetto, while the shared office fields above were filled
            ' with Sede_progetto.
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If

        ' C_SedeAmm1 is filled only when empty. The first row's office then becomes the
        ' administrative office of both rows in this pair, and a value already held from before is
        ' kept.
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4("IdSedeCompetenza").Value
        On Error GoTo Errore

        rrcd4("IdSedeAmm").Value = C_SedeAmm1

        On Error GoTo Errore

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0

        ' For currency 1001 the local columns mirror the euro columns after the sign
        ' normalisation.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If


        ' DValuta and AValuta always end as zero.
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' Reporting amount = local amount × the reporting rate for the currency, date and project.
        ' For example, 1000 × 0.02 = 20.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        ' F_TassoRendiconto is called again with the same currency, date and project, so both
        ' reporting columns and TassoCambio use one rate for the row. A rate of zero makes the
        ' reciprocal below fail, and Errore then discards this row.
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        ' IsoValuta holds the ISO code of the project's report currency, not of IdValuta.
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

        ' TassoCambio stores the reciprocal of the rate used above. For example, a rate of 0.02 is
        ' stored as 50.
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        ' Update commits this row at once. If a later row fails, the rows already updated stay in
        ' partitadoppia.
        rrcd4.Update()


        'CONTO NON LOCALE ADD DARE

        rrcd4.AddNew()
        ' Second row: the same amounts as the first row on Conto1, placed in the deposit columns
        ' so that the pair balances.
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Me.Iddate.Text
        rrcd4("dataFattura").Value = Me.Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = Conto1
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4("DataReport").Value = Me.Iddate.Text
        rrcd4("DataFattura").Value = Me.Iddate.Text
        rrcd4("idContatto").Value = 0
        ' IdValuta is set earlier here than in the first row. Either order works because the 1001
        ' test reads the field only after both are filled.
        rrcd4("IdValuta").Value = C_ValutaC
        rrcd4("Definito").Value = True
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0

        ' Only the deposit columns receive amounts here, while the first row used the withdrawal
        ' columns.
        If C_ValutaC <> 1001 Then
            rrcd4("importodepositi").Value = grossbirr.Text
            rrcd4("eurodepositi").Value = C_received

        Else
            rrcd4("importodepositi").Value = 0
            rrcd4("eurodepositi").Value = grossbirr.Text

        End If

        rrcd4("importoprelievi").Value = 0
        rrcd4("europrelievi").Value = 0

        ' With a negative gross, both rows flip. For example, grossbirr -100 leaves the first row
        ' with importodepositi 100 and this row with importoprelievi 100, so the pair still
        ' balances.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("idsede").Value = Id_SedeGlobale

        rrcd4("numerotransazione").Value = Numero_TransazioneGC1

        ' Same project as the first row, so both rows of this pair get the same rate and office
        ' rules.
        rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C

        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If

        ' C_SedeAmm1 was already filled by the first row, so both rows of the pair carry the same
        ' administrative office.
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4("IdSedeCompetenza").Value
        rrcd4("IdSedeAmm").Value = C_SedeAmm1

        On Error GoTo Errore
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If


        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' The currency, date and project match the first row, so the reporting amounts equal the
        ' first row's amounts in the opposite columns.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()

        ' A new number is taken for the second pair. From here on Numero_TransazioneGC1 no longer
        ' holds the first pair's number.
        AggiornaProgressivoPrimaNota(Numero_TransazioneGC1)
        Me.NumeroTransazioneGcS.Text = Numero_TransazioneGC1

        Numero_TransazioneGC1 = CDbl(Me.NumeroTransazioneGcS.Text)

        ' Third row: a withdrawal on Conto1 for project C_ProgettoRendiconto in the sending
        ' currency C_ValutaSC.
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Me.Iddate.Text
        rrcd4("dataFattura").Value = Me.Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = Conto1
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4("DataReport").Value = Me.Iddate.Text
        rrcd4("DataFattura").Value = Me.Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0

        ' For currency 1001 the local credit starts at zero and is then filled from europrelievi
        ' further down.
        If C_ValutaSC <> 1001 Then
            ' The local amount is AmountInCurrency, while the first pair used grossbirr.
            rrcd4("importoprelievi").Value = AmountInCurrency.Text
        Else
            rrcd4("importoprelievi").Value = 0
        End If

        rrcd4("eurodepositi").Value = 0
        ' The euro side takes NetTransferred in every currency. For currency 1001 the local
        ' columns are copied from it further down.
        rrcd4("europrelievi").Value = NetTransferred.Text

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If


        ' The currency is C_ValutaSC from here on, so the 1001 test and the rate below follow the
        ' sending currency.
        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Definito").Value = True
        rrcd4("idsede").Value = Id_SedeGlobale

        rrcd4("numerotransazione").Value = Numero_TransazioneGC1

        ' From here on the lines belong to C_ProgettoRendiconto, so the office and the rate are
        ' taken for that project.
        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto

        ' When the id is 10000001 or lower, the fallback C_SedeC is the office that was looked up
        ' earlier for C_ProgettoRendiconto, or the value it already held.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If

        On Error GoTo Errore
        ' The second pair uses C_SedeAmm, not C_SedeAmm1. Each project side keeps its own
        ' administrative office.
        If IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4("IdSedeCompetenza").Value
        rrcd4("IdSedeAmm").Value = C_SedeAmm

        On Error GoTo Errore

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0

        ' For currency 1001 the local withdrawal becomes the NetTransferred value left in
        ' europrelievi.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If


        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' The rate is looked up for C_ProgettoRendiconto, so the reporting amounts of this pair
        ' can differ from the first pair when the projects report differently.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()


        'AGG TOT SPESE

        rrcd4.AddNew()
        ' Fourth row: a deposit on Conto2 that balances the third row under the same number.
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Me.Iddate.Text
        rrcd4("dataFattura").Value = Me.Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = Conto2
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4("DataReport").Value = Me.Iddate.Text
        rrcd4("DataFattura").Value = Me.Iddate.Text
        rrcd4("idContatto").Value = 0

        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Definito").Value = True
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        ' As in the third row, the local amount is AmountInCurrency, or 0 for currency 1001 until
        ' it is copied from the euro column.
        If C_ValutaSC <> 1001 Then
            rrcd4("importodepositi").Value = AmountInCurrency.Text
        Else
            rrcd4("importodepositi").Value = 0
        End If

        rrcd4("importoprelievi").Value = 0
        ' C_received is NetTransferred converted with CDec, so this equals the third row's euro
        ' withdrawal.
        rrcd4("eurodepositi").Value = C_received
        rrcd4("europrelievi").Value = 0

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If

        rrcd4("idsede").Value = Id_SedeGlobale

        rrcd4("numerotransazione").Value = Numero_TransazioneGC1

        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto

        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If

        ' C_SedeAmm was filled by the third row unless it already held a value, so both rows of
        ' this pair share it.
        If IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4("IdSedeCompetenza").Value
        rrcd4("IdSedeAmm").Value = C_SedeAmm

        On Error GoTo Errore

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0

        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If


        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        ' The fourth row is committed, which completes both pairs.
        rrcd4.Update()

' At this point Numero_TransazioneGC1 holds the number of the second pair.
Fine:
        ' Close_rrcd runs both after success and after Resume Fine.
        Call Close_rrcd()
        ' Only the second pair's number is passed here. After an early error it is the first
        ' pair's number or 0.
        Call P_AggiornaLoco(Numero_TransazioneGC1, Id_SedeGlobale)


        ' Exit Sub keeps the success path from falling into Errore.
        Exit Sub


Errore:
        ' The message is the only notice of the failure. The sub ends without passing the error
        ' on.
        MsgBox(Err.Description)
        ' Only a row still being added is cancelled, and only while rrcd4 is open.
        If rrcd4.State = ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        ' Resume Fine clears the error, so closing the recordsets and P_AggiornaLoco still run.
        Resume Fine

    End Sub


End Class
