' Posts a compensation between two reporting projects as two double-entry transactions in
' partitadoppia. AggLgg_CambioStorni takes the bank account from row id 1 of
' TabellaContiUtiliTransfersHq and the transit account from F_ContoCompensazioni. It then appends
' four lines through the one recordset rrcd4. Under a first transaction number, the transit
' account gives the gross amount and the bank receives it, in currency C_ValutaC for
' C_progetto_Crendiconto_C. Under a second number, the bank gives the net amount and the transit
' account receives it, in C_ValutaSC for C_ProgettoRendiconto. Every line passes through the same
' steps (sign swap, the 1001 copy, rate conversion), and values held outside the method carry data
' between them.
Partial Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form


    Private Sub AggLgg_CambioStorni()
        Dim NumeroTransazioneCs As Double
        Dim ContoBanca As Double

        ' When both reporting projects are the same, nothing is posted and no transaction number
        ' is taken.
        If C_progetto_Crendiconto_C = C_ProgettoRendiconto Then Exit Sub
        'TRANSAZIONE TRANSITORIO


        On Error GoTo Errore
        ' Only idconto is read from this row; it becomes the bank account on the second and third
        ' lines.
        rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' If row id 1 is missing, this read fails and the error is reported before any line is
        ' posted.
        ContoBanca = rrcd0.Fields("idconto").Value
        rrcd0.Close()

        ' This transit account is stored outside the method and used for the first and fourth
        ' lines.
        C_contoTransitorio = F_ContoCompensazioni()

        ' The site is looked up only when a project is set and above 10000001; otherwise the value
        ' from an earlier call stays.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)


        ' C_SedeC filled here is the fallback competence site for all four lines, including those
        ' of the other project.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        ' C_received keeps the net amount as typed and supplies the euro side of the first, second
        ' and fourth lines.
        C_received = NetTransferred.Text
        Id_Progetto = C_progetto_Crendiconto_C


        ' This exit comes after C_received and Id_Progetto have already changed, but before any
        ' number is taken or any line is written.
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub



        ' NumeroTransazioneCs starts at 0, and the next line shows whatever the call leaves in it,
        ' so the code relies on the routine updating this variable.
        AggiornaProgressivoPrimaNota(NumeroTransazioneCs)
        NumeroTransazioneGcC.Text = NumeroTransazioneCs

        ' Reading the text box back means the first two lines carry the number as the text box
        ' converts it to Double.
        NumeroTransazioneCs = NumeroTransazioneGcC.Text

        'Conto bancaProgetto x Rendiconto__________________________________________________________________
        '*******************************************************************************
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The recordset serves only to append rows; no row it returns is read.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' idprogetto is fixed at 10000001 on all four lines; the project the line belongs to goes
        ' into idprogettorendiconto instead.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_contoTransitorio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' For a currency other than 1001, the currency column takes Grossbirr and the euro column
        ' takes the net amount. For 1001 only the euro column is set here, and the currency column
        ' is filled from it further down.
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
            rrcd4.Fields("europrelievi").Value = C_received
        Else
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = Grossbirr.Text
        End If
        ' Negative amounts move to the opposite side as positives. For example, Grossbirr of -200
        ' gives importoprelievi -200, and the check below turns that into importodepositi 200 and
        ' importoprelievi 0. The depositi check runs first, so a value moved into depositi is not
        ' moved back.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazioneCs
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        ' Projects above 10000001 get their own site; any other value falls back to C_SedeC.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        End If
        ' C_SedeAmm1 is filled only when empty, so once set it is reused for the second line and
        ' kept by later calls, since nothing here clears it.
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4.Fields("IdSedeCompetenza").Value
        On Error GoTo Errore
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' With currency 1001 both column pairs must hold the same figures. For example, Grossbirr
        ' 500 gives europrelievi 500, and here importoprelievi becomes 500 as well.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by zero leaves DValuta and AValuta at zero on every line.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The reporting columns are the currency amounts times the rate for the line's currency,
        ' report date and project. For example, importoprelievi 500 at rate 0.9 gives
        ' AvereRendiconto 450 and Darerendiconto 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        ' IsoValuta holds the project's reporting currency, not the line's own currency.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        ' TassoCambio stores the inverse of the rate used above; a rate of 0.9 gives about 1.111.
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Each Update writes its line at once. Lines already written stay in the table if a later
        ' step jumps to Errore, because the handler only cancels the pending line.
        rrcd4.Update()
        '**********************************************************************************

        'Conto CCPaga__________________________________________________________________
        '*****************************************************************************'
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The bank line mirrors the first line: it receives what the transit account gave, under
        ' the same transaction number and project.
        rrcd4.Fields("idconto").Value = ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Definito").Value = True

        ' The amounts are the same as on the first line but on the deposit side, so the pair
        ' balances in both column pairs.
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importodepositi").Value = Grossbirr.Text
            rrcd4.Fields("eurodepositi").Value = C_received
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = Grossbirr.Text
        End If
        ' The withdrawal columns are cleared explicitly, so the sign checks below compare against
        ' zero instead of an unset field.
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazioneCs
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        End If
        If IsNt(C_SedeAmm1) Then C_SedeAmm1 = rrcd4.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()

        'Conto bancaProgetto x Rendiconto________________________________________________________________
        AggiornaProgressivoPrimaNota(NumeroTransazioneCs)
        NumeroTransazioneGcS.Text = NumeroTransazioneCs

        ' From here on, NumeroTransazioneCs holds the second number, and that is the one passed to
        ' P_AggiornaLoco.
        NumeroTransazioneCs = NumeroTransazioneGcS.Text
        '*****************************************************************************'

        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        ' The bank now gives AmountInCurrency in currency C_ValutaSC. For 1001 the currency column
        ' is filled later from the euro side.
        If C_ValutaSC <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = AmountInCurrency.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        rrcd4.Fields("eurodepositi").Value = 0
        ' The euro side reads NetTransferred directly; C_received holds the same text, set from it
        ' at the start.
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = C_ValutaSC
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazioneCs
        ' The second pair is booked against C_ProgettoRendiconto, so its site and rate come from
        ' that project.
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        End If
        On Error GoTo Errore
        ' Lines three and four share C_SedeAmm, which is filled only when empty, like C_SedeAmm1
        ' for the first pair.
        If IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        'a importo peopsiti la movimetazione valuta diventa zero
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()


        'Conto transitorio________________________________________________________________
        '*******
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' The transit account receives what the bank gave on the third line, which brings the
        ' transit account back to balance across the two transactions.
        rrcd4.Fields("idconto").Value = C_contoTransitorio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaSC
        rrcd4.Fields("Definito").Value = True
        ' The currency amount matches the third line's withdrawal, and the euro side uses
        ' C_received, which is equal to NetTransferred.
        If C_ValutaSC <> 1001 Then
            rrcd4.Fields("importodepositi").Value = AmountInCurrency.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = C_received
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazioneCs
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        End If
        If IsNt(C_SedeAmm) Then C_SedeAmm = rrcd4.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If


        'a importo peopsiti la movimetazione valuta diventa zero
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)



        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Update()

' This point is reached only after all four lines are written, and only then is P_AggiornaLoco
' called, with the second transaction number.
Chiudi:
        Close_rrcd()
        P_AggiornaLoco(NumeroTransazioneCs, Id_SedeGlobale)
        Exit Sub

Errore:
        ' The pending line is dropped so that Close_rrcd can close rrcd4, and the error goes back
        ' to Command1_Click, which shows it and skips the link record.
        Dim nErrStorni As Integer = Err.Number
        Dim sErrStorni As String = Err.Description
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        End If
        Close_rrcd()
        ' The same number and description are raised again, so the caller sees the original error
        ' rather than one from the cleanup.
        Err.Raise(nErrStorni, , sErrStorni)

    End Sub

End Class
