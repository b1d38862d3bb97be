' Posts a transfer read from the form as double-entry rows in the partitadoppia table, through the
' shared ADODB recordset rrcd4 on connection cn. Each transaction gets up to three rows: a
' withdrawal on the account from F_ProgettiCreditiOng, a deposit on the bank account
' C_ContoBanca_C, and a bank-charges row on C_ContoSpese_C when a numeric charge is entered.
' Amounts are first worked out from the text boxes and the exchange rate into the shared fields
' C_received, C_Transferred and C_bank. The code then either inserts rows under a fresh
' transaction number, or rewrites the rows already stored under the number in the form. When
' rewriting, it reuses existing rows in query order, appends rows that are missing and deletes any
' left over. Every path ends at brc6, where Close_rrcd releases the recordset.
Imports ADODB

Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    Private Sub AggLgg_ProjToOngCarica()
        ' Receives the new transaction number from AggiornaProgressivoPrimaNota; it is only used
        ' by the insert branch.
        Dim nn As Double
        ' Only a set project id above 10000001 replaces C_SedeCompetenza_C with that project's
        ' Sede_progetto; otherwise the value already held is kept.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)

        ' Nothing is computed or written unless the exchange rate is numeric, because every
        ' converted amount below divides by it.
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
        ' questo per le partite create dal RiconciliaClicca_Bloccato
        received.Text = CDbl(grossbirr.Text) + 0 - (If(IsNt(Bankcharges.Text), 0, CDbl(Bankcharges.Text)) + 0)
        ' Converts the net amount with the rate and rounds to cents. Continuing the example, 980 /
        ' 25 = 39.2.
        C_received = CDbl(received.Text) / CDbl(ExchangeRate_C.Text)

        C_received = Math.Round(C_received, 2)
        C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text), 2)

        ' Charges in converted units are what was sent minus what arrived. Example:
        ' CambiatiInforEuro 40 and C_received 39.2 give C_bank 0.8.
        C_bank = C_Transferred - C_received
        ' With no charges entered the received amount is forced equal to the transferred one, so
        ' C_bank is 0 and the withdrawal and deposit rows balance exactly.
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If

        If C_ValutaC = 1001 Then
            C_bank = CDbl(grossbirr.Text) + 0 - (CDbl(received.Text) + 0)
        End If
        Id_Progetto = C_progetto_Crendiconto_C
        ' A missing or non-numeric transaction number selects the insert branch; a numeric one
        ' selects the rewrite branch further down.
        If Not IsNumeric(Numerotransazione_C.Text) Or IsNt(Numerotransazione_C.Text) Then

            ' nn, as left by AggiornaProgressivoPrimaNota, is shown to the user, written back into
            ' the form and stamped on every row inserted below.
            AggiornaProgressivoPrimaNota(nn)

            MsgBox(S_InfoRcdNr & nn)
            Numerotransazione_C.Text = nn
            ' Until the On Error Resume Next further down, a failure jumps to errorhandler, which
            ' shows the message and still closes the recordset.
            On Error GoTo errorhandler
            ' The filter idtransazione = 0 opens a keyset recordset that is used only to append
            ' rows; stored rows are not changed by this branch.
            TblOutput = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd4.AddNew()
            ' First row: the withdrawal side of the transfer, booked under the fixed project id
            ' 10000001 and the account returned by F_ProgettiCreditiOng.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idconto").Value = F_ProgettiCreditiOng()

            ' IdGruppo is looked up from the account just written, so idconto must be set before
            ' this line.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            If Not C_ValutaC = 1001 Then
                rrcd4.Fields("importoprelievi").Value = grossbirr.Text
                rrcd4.Fields("europrelievi").Value = C_Transferred
            Else
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("europrelievi").Value = grossbirr.Text
            End If

            ' Normalises signs so no amount column stays negative: a negative value moves, made
            ' positive, to the opposite side and its own column is zeroed. Example:
            ' importoprelievi -50 becomes importodepositi 50 and importoprelievi 0.
            If (rrcd4.Fields("importodepositi").Value < 0) Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1) : rrcd4.Fields("importodepositi").Value = 0
            If (rrcd4.Fields("importoprelievi").Value < 0) Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1) : rrcd4.Fields("importoprelievi").Value = 0

            If (rrcd4.Fields("eurodepositi").Value < 0) Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1) : rrcd4.Fields("eurodepositi").Value = 0
            If (rrcd4.Fields("europrelievi").Value < 0) Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1) : rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("numerotransazione").Value = nn
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            Id_Progetto = C_progetto_Crendiconto_C
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C

            ' An empty C_SedeAmm1 falls back to the sede competenza. The shared value is then
            ' reused unchanged by the bank and charges rows.
            If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1


            ' From here on, any failing assignment is skipped silently. This covers a row whose
            ' table has no DValuta or AValuta column, and it stays in force to the end of the
            ' insert branch.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            ' For currency 1001 the native columns mirror the converted ones, so both pairs hold
            ' the same figures.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            ' Multiplying by 0 leaves DValuta and AValuta at zero whatever the amounts are.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            ' Report amounts equal the native amount times the rate from F_TassoRendiconto for
            ' this currency, date and report project. Example: importoprelievi 1000 at rate 0.04
            ' gives AvereRendiconto 40.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))    ' 30/11/2018
            ' TassoCambio stores the reciprocal of that same rate: 1 / 0.04 = 25.
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            ' Saves the withdrawal row before AddNew starts the bank row. Skipping Update here
            ' would let the next AddNew take over the pending row.
            rrcd4.Update()
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' Second row: the deposit of the net received amount on the bank account
            ' C_ContoBanca_C.
            rrcd4.Fields("idconto").Value = C_ContoBanca_C
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            If Not C_ValutaC = 1001 Then
                rrcd4.Fields("importodepositi").Value = received.Text
                rrcd4.Fields("eurodepositi").Value = C_received
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("eurodepositi").Value = received.Text
            End If
            If (rrcd4.Fields("importodepositi").Value < 0) Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1) : rrcd4.Fields("importodepositi").Value = 0
            If (rrcd4.Fields("importoprelievi").Value < 0) Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1) : rrcd4.Fields("importoprelievi").Value = 0

            If (rrcd4.Fields("eurodepositi").Value < 0) Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1) : rrcd4.Fields("eurodepositi").Value = 0
            If (rrcd4.Fields("europrelievi").Value < 0) Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1) : rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = nn
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            Id_Progetto = C_progetto_Crendiconto_C

            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error Resume Next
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

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))    ' 30/11/2018
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()

            ' A third row is written only when Bankcharges holds a non-empty number; otherwise the
            ' transaction has just the two rows.
            If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then
            Else
                rrcd4.AddNew()
                ' Unlike the other rows, the project comes from Progetto_Collegato of the expense
                ' account rather than the fixed 10000001.
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
                rrcd4.Fields("dataTransazione").Value = Iddate.Text
                rrcd4.Fields("dataFattura").Value = Iddate.Text
                ' The description gets the prefix "Oneri " and at most the first 50 characters of
                ' the form description.
                rrcd4.Fields("Description").Value = "Oneri " & Microsoft.VisualBasic.Left(Description.Text, 50)
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("idconto").Value = C_ContoSpese_C
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("DataReport").Value = Iddate.Text
                rrcd4.Fields("DataFattura").Value = Iddate.Text
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("IdValuta").Value = C_ValutaC
                ' Only the charges row records C_Contatto in IdProgettoAdmin.
                rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("Definito").Value = True
                If Not C_ValutaC = 1001 Then
                    rrcd4.Fields("importodepositi").Value = Bankcharges.Text
                Else
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                rrcd4.Fields("importoprelievi").Value = 0
                ' A negative C_bank, which happens when more arrived than was sent, is moved to
                ' europrelievi by the sign checks that follow.
                rrcd4.Fields("eurodepositi").Value = C_bank
                rrcd4.Fields("europrelievi").Value = 0
                If (rrcd4.Fields("importodepositi").Value < 0) Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1) : rrcd4.Fields("importodepositi").Value = 0
                If (rrcd4.Fields("importoprelievi").Value < 0) Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1) : rrcd4.Fields("importoprelievi").Value = 0

                If (rrcd4.Fields("eurodepositi").Value < 0) Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1) : rrcd4.Fields("eurodepositi").Value = 0
                If (rrcd4.Fields("europrelievi").Value < 0) Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1) : rrcd4.Fields("europrelievi").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = nn
                rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
                Id_Progetto = C_progetto_Crendiconto_C

                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
                rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1

                On Error Resume Next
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

                rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))    ' 30/11/2018
                rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

                rrcd4.Update()
            End If
        Else
            ' Rewrite branch: the rows already stored under the typed transaction number are
            ' overwritten in query order instead of being deleted and reinserted.
            On Error GoTo errorhandler
            TblOutput = "SELECT * FROM PartitaDoppia "
            TblOutput = TblOutput & " WHERE NumeroTransazione = "
            TblOutput = TblOutput & Numerotransazione_C.Text
            TblOutput = TblOutput & " and idsede = "
            TblOutput = TblOutput & Sede_Passaggio

            ' A positive net amount puts rows with the largest withdrawals first, so the old
            ' withdrawal row is the one reused for the withdrawal line. Otherwise the order
            ' follows deposits, matching the side the sign swap below gives that line.
            If NetTransferred.Text > 0 Then
                TblOutput = TblOutput & " ORDER BY ImportoPrelievi desc, importodepositi desc"
            Else
                TblOutput = TblOutput & " ORDER BY Importodepositi desc, ImportoPrelievi desc"
            End If
            'KEY FIELDS: NumeroTransazione, idsede, DataReport, Description, idconto, DataFattura, importoprelievi, importodepositi, europrelievi, eurodepositi


            rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With no stored rows, a new one is started carrying the typed number and
            ' C_SedeCompetenza_C as idsede.
            If rrcd4.EOF Then
                rrcd4.AddNew()
                rrcd4.Fields("numerotransazione").Value = Numerotransazione_C.Text
                rrcd4.Fields("idsede").Value = C_SedeCompetenza_C
            End If

            ' The current row, reused or new, becomes the withdrawal line on the
            ' F_ProgettiCreditiOng account.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""


            rrcd4.Fields("idconto").Value = F_ProgettiCreditiOng()

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("importodepositi").Value = 0
            If Not C_ValutaC = 1001 Then
                rrcd4.Fields("importoprelievi").Value = grossbirr.Text
            Else
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            rrcd4.Fields("eurodepositi").Value = 0
            ' In this branch the converted withdrawal is taken from NetTransferred, not from
            ' C_Transferred as in the insert branch.
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text

            If (rrcd4.Fields("importodepositi").Value < 0) Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1) : rrcd4.Fields("importodepositi").Value = 0
            If (rrcd4.Fields("importoprelievi").Value < 0) Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1) : rrcd4.Fields("importoprelievi").Value = 0

            If (rrcd4.Fields("eurodepositi").Value < 0) Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1) : rrcd4.Fields("eurodepositi").Value = 0
            If (rrcd4.Fields("europrelievi").Value < 0) Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1) : rrcd4.Fields("europrelievi").Value = 0

            ' idsede is not rewritten here, so a reused first row keeps the sede it was selected
            ' with.
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error Resume Next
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

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))    ' 30/11/2018
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()

            ' After Update the cursor still sits on the saved row. If another row follows,
            ' MoveNext reaches it and brc2 overwrites it; if the move lands past the end, the
            ' first field write fails and jumps to brc1.
            On Error GoTo brc1
            If rrcd4.EOF Then
            Else
                rrcd4.MoveNext()
                GoTo brc2
            End If
' Reached when no stored row is left to reuse, so the bank line is appended as a new row.
brc1:
            rrcd4.AddNew()
            rrcd4.Fields("numerotransazione").Value = Numerotransazione_C.Text
' Fills the current row as the bank deposit line, whether it is reused or new.
brc2:
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_ContoBanca_C
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            If Not C_ValutaC = 1001 Then
                rrcd4.Fields("importodepositi").Value = received.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = C_received
            rrcd4.Fields("europrelievi").Value = 0
            If (rrcd4.Fields("importodepositi").Value < 0) Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1) : rrcd4.Fields("importodepositi").Value = 0
            If (rrcd4.Fields("importoprelievi").Value < 0) Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1) : rrcd4.Fields("importoprelievi").Value = 0

            If (rrcd4.Fields("eurodepositi").Value < 0) Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1) : rrcd4.Fields("eurodepositi").Value = 0
            If (rrcd4.Fields("europrelievi").Value < 0) Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1) : rrcd4.Fields("europrelievi").Value = 0
            ' The bank line is always reassigned to C_SedeCompetenza_C, so a reused row moves to
            ' that sede.
            rrcd4.Fields("idsede").Value = C_SedeCompetenza_C
            rrcd4.Fields("numerotransazione").Value = Numerotransazione_C.Text
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error Resume Next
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

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))    ' 30/11/2018
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()
            ' Same reuse-or-append step for the charges line: advance to a following stored row,
            ' or fall to brc3 when none is left.
            On Error GoTo brc3
            If rrcd4.EOF Then
            Else
                rrcd4.MoveNext()
                GoTo brc4
            End If
brc3:
            ' A new charges row is appended only for a valid charge. Otherwise the code goes
            ' straight to cleanup, and any rows still stored after the bank line are deleted
            ' there.
            If IsNumeric(Bankcharges.Text) = True And Not IsNt(Bankcharges.Text) Then
                rrcd4.AddNew()
                rrcd4.Fields("numerotransazione").Value = Numerotransazione_C.Text
            Else
                GoTo brc5
            End If
brc4:
            ' Fills the charges line. This also runs on a reused third row, even when no charge
            ' was entered.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = "Oneri " & Microsoft.VisualBasic.Left(Description.Text, 50)
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_ContoSpese_C
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            If Not C_ValutaC = 1001 Then
                rrcd4.Fields("importodepositi").Value = Bankcharges.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = C_bank
            rrcd4.Fields("europrelievi").Value = 0
            If (rrcd4.Fields("importodepositi").Value < 0) Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1) : rrcd4.Fields("importodepositi").Value = 0
            If (rrcd4.Fields("importoprelievi").Value < 0) Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1) : rrcd4.Fields("importoprelievi").Value = 0

            If (rrcd4.Fields("eurodepositi").Value < 0) Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1) : rrcd4.Fields("eurodepositi").Value = 0
            If (rrcd4.Fields("europrelievi").Value < 0) Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1) : rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = C_SedeCompetenza_C
            rrcd4.Fields("numerotransazione").Value = Numerotransazione_C.Text
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error Resume Next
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

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))    ' 30/11/2018
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()
' Whatever stored rows remain after the last line written are removed, so the transaction keeps
' only the rows rebuilt above.
brc5:
            On Error GoTo brc6
            ' Each pass advances one row and deletes the row it lands on. The pass that moves past
            ' the last row makes Delete fail, and that failure jumps to brc6 to end the loop.
            Do Until rrcd4.EOF
                rrcd4.MoveNext()
                rrcd4.Delete()
            Loop


        End If
' Both branches end here, so the recordset is closed on success as well as after a handled error.
brc6:
        Close_rrcd()
        Exit Sub
' Shows the ADODB or runtime error text, then resumes at brc6 so the recordset is still closed.
errorhandler:
        MsgBox(Err.Description)
        Resume brc6

    End Sub

End Class
