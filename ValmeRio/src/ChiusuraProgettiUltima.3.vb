' Posts the closing entries of a project's reporting period as one double-entry transaction: up to
' six rows are added to the partitadoppia table through the rrcd4 recordset, one for the total
' credit and one for each funding share read from the form's text boxes. All rows share one
' transaction number from ErrorHandling.AggiornaProgressivoPrimaNotaserie, the project C_Progetto,
' the dates in DataRegistrazione and DataChiusura, and report-currency amounts derived through
' F_TassoRendiconto. The credit row is put on the side opposite to the share rows, so a credit of
' 1000 against shares totalling 1000 gives matching deposit and withdrawal sides. Whether it
' completes or bails out, control ends at errore1, which closes the recordset, calls
' P_AggiornaLoco with the transaction number, then Azzera and Ridimensiona.
Partial Class ChiusuraProgettiUltima
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes the closing rows for C_Progetto in a fixed order: credit total, then the donor, PL,
    ''' third-party, ONG and other-funder shares. Each row is built in the same way and differs only
    ''' in amount source, side, account and contact.
    ''' </summary>
    Private Sub AggLgg_ChiudiCrediti()
        ' Until the first On Error Resume Next inside a block, any runtime error jumps straight to
        ' the cleanup at errore1. An example is a closing date or credit text that cannot be
        ' converted.
        On Error GoTo errore1
        ' Without a project nothing is written, but errore1 still runs P_AggiornaLoco, with
        ' NumeroTransazione still at its default of 0.
        If IsNothing.IsNt(C_Progetto) = True Then
            GoTo errore1
        End If
        Dim DataRegistrazione1 As Date
        Dim NumeroTransazione As Double
        Dim Somma As Double
        ' DateSerial rolls day overflow into the next month and year, so a closing date of 31/12
        ' yields 1 January of the following year.
        DataRegistrazione1 = DateSerial(Year(DataChiusura.Text), Month(DataChiusura.Text), Day(DataChiusura.Text) + 1)
        ' Nothing is posted only when IsNt returns True for every one of the six amount boxes. If
        ' any one fails that test, the code goes on to take a number and open the table.
        If IsNothing.IsNt(CreditoTotale.Text) = True And IsNothing.IsNt(QuotaPl.Text) = True And IsNothing.IsNt(QuotaDonor.Text) = True And IsNothing.IsNt(QuotaTerzi.Text) = True And IsNothing.IsNt(QuotaAltriF.Text) = True And IsNothing.IsNt(QuotaOng.Text) = True Then
            GoTo errore1
        End If
        ' NumeroTransazione, as left after this call, is stamped on every row written below and is
        ' later handed to P_AggiornaLoco, which links the rows into one transaction.
        ErrorHandling.AggiornaProgressivoPrimaNotaserie(NumeroTransazione)
        ''partite doppie
        sql = "select * from partitadoppia where idtransazione =0"
        ' The recordset is opened only to append rows with AddNew. A keyset cursor with
        ' pessimistic locking is required for the Update calls to write through this connection.
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Somma = 0
        Somma = CreditoTotale.Text
        ' The same IsNt test guards each block, so each share is written independently of the
        ' others.
        If IsNothing.IsNt(Somma) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            ' C_SedeCompetenza is a shared field, recomputed from the project in every block, and
            ' used for both the competence and administrative office columns.
            C_SedeCompetenza = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza
            ' Two dates are stored: the registration date from DataRegistrazione as transaction
            ' date, and the closing date as report date. The latter also selects the rate in
            ' F_TassoRendiconto below.
            rrcd4.Fields("dataTransazione").Value = DataRegistrazione.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Chiusura periodo di rendicontazione"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            ' Every row carries the same number, which is what groups the credit and share rows as
            ' one entry.
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            ' The credit row uses the reverse convention of the share rows: a positive credit of
            ' 1000 goes to europrelievi = 1000, while a negative one of -1000 goes to eurodepositi
            ' = 1000. Either way the stored amount is never negative.
            If Somma < 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = Somma * -1
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = Somma
            End If
            ' The credit row is booked on the account returned by Id_CreditiProgettiRealizzati,
            ' with no contact.
            rrcd4.Fields("idconto").Value = Id_CreditiProgettiRealizzati()
            rrcd4.Fields("idContatto").Value = 0
            ' IdGruppo is derived from the account just set, so idconto must be assigned before
            ' this line.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            ' This handler stays in force for the rest of the method, so from here on, a failing
            ' step in this or any later block is skipped silently instead of jumping to errore1.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' The local-currency columns end up equal to the euro columns; the zeros written in
            ' the sign branch are overwritten here.
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            ' Both value columns end up 0 whatever the amount, because the product is multiplied
            ' by zero.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                ' Report amounts are the booked amount times the project rate for the row's
                ' currency on the report date. For example, 600 with a rate of 1.1 gives 660 in
                ' Dare or Avere.
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                ' The ISO code stored is that of the project's report currency, not of the booking
                ' currency.
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
                ' TassoCambio holds the inverse of the same rate, so a rate of 1.1 stores about
                ' 0.909.
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            rrcd4.Fields("Loco").Value = 0

            ' Update commits this row before AddNew starts the next; the recordset stays open for
            ' all six blocks.
            rrcd4.Update()
        End If
        ' Resetting to 0 matters because of Resume Next: if the next conversion fails, Somma stays
        ' 0 rather than carrying the credit amount into the donor row.
        Somma = 0
        ' Adding 0 forces the text through numeric addition, so the box content is converted to a
        ' number before the assignment.
        Somma = QuotaDonor.Text + 0
        If IsNothing.IsNt(Somma) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            C_SedeCompetenza = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza
            rrcd4.Fields("dataTransazione").Value = DataRegistrazione.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Chiusura periodo di rendicontazione"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            ' Share rows use the opposite side to the credit row: a positive share of 600 goes to
            ' eurodepositi = 600, and a negative share of -600 goes to europrelievi = 600.
            If Somma < 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = Somma * -1
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = Somma
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' The donor row is booked on the donor account and contact held in C_ContoDonor and
            ' C_ContattoDonor. Both must be set before this method runs.
            rrcd4.Fields("idconto").Value = C_ContoDonor
            rrcd4.Fields("idContatto").Value = C_ContattoDonor
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            rrcd4.Fields("Loco").Value = 0

            rrcd4.Update()
        End If
        Somma = 0
        ' The PL share follows the donor pattern; a non-numeric box leaves Somma at 0 because of
        ' the earlier reset.
        Somma = QuotaPl.Text + 0
        If IsNothing.IsNt(Somma) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            C_SedeCompetenza = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza
            rrcd4.Fields("dataTransazione").Value = DataRegistrazione.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Chiusura periodo di rendicontazione"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            If Somma < 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = Somma * -1
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = Somma
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' The PL row uses C_ContoPL with contact C_ContattoPl.
            rrcd4.Fields("idconto").Value = C_ContoPL
            rrcd4.Fields("idContatto").Value = C_ContattoPl
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            rrcd4.Fields("Loco").Value = 0

            rrcd4.Update()
        End If
        Somma = 0
        ' The third-party share follows the same conversion and reset rules as the shares above.
        Somma = QuotaTerzi.Text + 0
        If IsNothing.IsNt(Somma) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            C_SedeCompetenza = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza
            rrcd4.Fields("dataTransazione").Value = DataRegistrazione.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Chiusura periodo di rendicontazione"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            If Somma < 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = Somma * -1
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = Somma
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' The third-party row is booked on C_ContoTerzi with contact C_ContattoTerzi.
            rrcd4.Fields("idconto").Value = C_ContoTerzi
            rrcd4.Fields("idContatto").Value = C_ContattoTerzi
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            rrcd4.Fields("Loco").Value = 0

            rrcd4.Update()
        End If
        Somma = 0
        ' The ONG share is read in the same way as the other shares.
        Somma = QuotaOng.Text + 0
        If IsNothing.IsNt(Somma) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            C_SedeCompetenza = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza
            rrcd4.Fields("dataTransazione").Value = DataRegistrazione.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Chiusura periodo di rendicontazione"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            If Somma < 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = Somma * -1
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = Somma
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' The ONG row uses C_ContoOng and, like the credit row, carries contact 0.
            rrcd4.Fields("idconto").Value = C_ContoOng
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            rrcd4.Fields("Loco").Value = 0

            rrcd4.Update()
        End If
        Somma = 0
        ' The other-funders share is the last row written.
        Somma = QuotaAltriF.Text + 0
        If IsNothing.IsNt(Somma) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            C_SedeCompetenza = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza
            rrcd4.Fields("dataTransazione").Value = DataRegistrazione.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Chiusura periodo di rendicontazione"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroTransazione
            If Somma < 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = Somma * -1
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = Somma
                rrcd4.Fields("europrelievi").Value = 0

            End If
            ' The other-funders row uses C_ContoAltriF with contact 0.
            rrcd4.Fields("idconto").Value = C_ContoAltriF
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            rrcd4.Fields("Loco").Value = 0

            rrcd4.Update()
        End If
errore1:
        ' Closing only when not closed allows this point to be reached from the early exits.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd4.Close()
        ' From here, failures in the follow-up calls are ignored, so the form is reset and resized
        ' even if the transaction update fails.
        On Error Resume Next
        ' This runs even when no row was written, passing whatever transaction number was
        ' obtained, or 0 on an early exit.
        P_AggiornaLoco(NumeroTransazione, Id_SedeGlobale)
        ' The form is reset and resized only after the posting and the transaction update.
        Azzera()
        Ridimensiona()
    End Sub
End Class
