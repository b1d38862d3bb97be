' Saves a transfer received from headquarters as a set of PartitaDoppia rows under one entry
' number, then brings that entry's euro total back to zero. The exchange rate, the bank euros and
' the charge euros are first worked out from grossbirr, CambiatiInforEuro, received and
' Bankcharges. The entry number then picks one of four writing paths: new or edited, positive or
' reversed. Each path adds a transfers row, a bank row and an optional charge row through the
' shared recordset rrcd4. Every path that writes rows ends at Errori1, which closes the
' recordsets, commits any open transaction and runs the rounding correction through rrcd10 and
' rrcd13. Errori shows a failure, drops the pending row, rolls back and resumes at Errori1 once; a
' second failure ends the procedure.
Partial Class Transferhq_IE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves a transfer received from headquarters as one double-entry transaction. It writes a
    ''' withdrawal on the transfers account, a deposit on the bank account and, when Bankcharges
    ''' is filled, a charge row. It handles new and edited entries, both positive and negative,
    ''' and ends by moving any leftover euro difference onto one row.
    ''' </summary>
    Private Sub AggLgg_Trasf_Ricevuti()
        ' Holds the number taken at condizione1 for a new entry, positive or reversed. The edit
        ' paths never set it and take the entry number from Numerotransazione.Text instead, so on
        ' an edit it stays at its default.
        Dim NrTransazione As Double
        ' Euros exchanged: CambiatiInforEuro rounded to 2 places. It is used only to derive
        ' ValoreFinale, while the transfers rows read CambiatiInforEuro.Text directly and so take
        ' the value as typed, not rounded.
        Dim ValoreEuro As Double
        ' Euros credited to the bank: received divided by the rounded rate, kept to 2 places. The
        ' bank row stores it as it is on the positive paths and negated on the two reversal paths.
        Dim Somma As Double
        ' Euro value of the bank charges. It becomes ValoreBanca and the euro amount of the charge
        ' row on every path, and it is forced to 0 when Bankcharges is empty.
        Dim ValoreFinale As Double
        ' Unbalanced euro sum read back by the correction at the end. It is reset to 0 before the
        ' query and overwritten for each result row.
        Dim Differenza As Decimal
        ' Entry number read back from the correction query. Being an Integer, it takes only values
        ' in Integer range, so a stored number beyond that range throws when it is assigned and
        ' goes to Errori.
        Dim NrTransRiga As Integer
        ' Sede read back together with NrTransRiga. The two values pick the rows that the
        ' correction query is allowed to update.
        Dim C_idsede As Integer
        ' Set once Errori has resumed at Errori1, so a second error ends the procedure.
        Dim B_Ripreso As Boolean
        ' Set while the entry's rows (after an edit's delete) are written in one database
        ' transaction.
        Dim InTransazione As Boolean

        ' Only project ids above 10000001 move C_SedeC to the project's sede. The transfer and
        ' bank rows use 10000001 itself as idprogetto.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
            ' C_SedeC is written as IdSedeCompetenza on every row of every path, so this lookup
            ' has to run before any row is built.
            C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
        End If

        ' Local units per euro, rounded to 6 places. The text fields are converted here before
        ' any check runs, so an empty or non-numeric grossbirr, CambiatiInforEuro or received
        ' throws to the caller.
        ExchangeRate.Text = Math.Round(grossbirr.Text / CambiatiInforEuro.Text, 6)
        ' Divides by the rate as rounded to 6 places, not by the exact ratio. Example: grossbirr
        ' 10000 and CambiatiInforEuro 300 give a rate of 33.333333. Received 9900 then gives
        ' 297.0000029..., which rounds to 297.00, so ValoreFinale comes out as 3.00.
        Somma = received.Text / ExchangeRate.Text
        Somma = Math.Round(Somma, 2)
        ' FormatNumber returns text rounded to 2 places, and assigning it to the Double turns it
        ' back into a number.
        ValoreEuro = FormatNumber(CambiatiInforEuro.Text, 2)
        ' Somma is already rounded to 2 places, so this pass through text leaves its value
        ' unchanged.
        Somma = FormatNumber(Somma, 2)

        ' Euro value of the bank charges: euros exchanged minus euros credited to the bank.
        ' Example: grossbirr 10000 and CambiatiInforEuro 200 give a rate of 50, received 9900
        ' gives Somma 198.00, so ValoreFinale is 2.00. With Check1 set, the transfer row's
        ' 200.00 then equals the bank row's 198.00 plus the charge row's 2.00.
        ValoreFinale = FormatNumber((ValoreEuro - Somma), 2)
        ' I used it to eleminate the deference.
        If IsNt(Bankcharges.Text) Then
            ' With no bank charges no charge row is written and ValoreFinale is 0. With Check1
            ' set, the euro gap between CambiatiInforEuro and Somma stays in the entry. The
            ' correction at the end then adds it onto a deposit row, provided the entry's
            ' dates pass its date filter.
            Somma = Math.Round(received.Text / ExchangeRate.Text, 2)
            ValoreFinale = 0
        End If

        ' Set before any check can exit, so ValoreBanca holds the charge value even when
        ' nothing is saved.
        ValoreBanca = ValoreFinale
        ' An empty number means a new entry, which passes the date and rate checks first. "-1"
        ' saves nothing. Any other value is an edit and goes to condizione0 without those
        ' checks.
        If IsNt(Numerotransazione.Text) Then
            GoTo ControlloDate
        End If
        ' The comparison is on the text, so only the exact string "-1" stops the save. A value
        ' such as "-1.0" takes the edit path instead.
        If Numerotransazione.Text = "-1" Then
            ' Returns before any transaction is opened or any row is written. ValoreBanca has
            ' already been set by then.
            Exit Sub
        Else
            ' Any other non-empty text, numeric or not, goes to the edit path without passing the
            ' date and rate checks.
            GoTo condizione0
        End If

ControlloDate:
        ' A rejected date stops a new entry before a number is taken or any row is written.
        If Not ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) Then
            ' S_WrongDate supplies the message text. Focus then moves to the transaction date so
            ' the user can correct it and save again.
            MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
            Iddate.Focus()
            Exit Sub
        End If
        ' Exits without a message; nothing has been written yet.
        If IsNumeric(ExchangeRate.Text) = False Then
            Exit Sub
        End If
        ' ControlloDate is reached only through the IsNt test on Numerotransazione. As long as
        ' that text is unchanged since the test, this branch goes to condizione1.
        If Not IsNumeric(Numerotransazione.Text) Or IsNt(Numerotransazione.Text) Then
            GoTo condizione1
        Else
            GoTo condizione0
        End If

condizione1:
        ' Runs before BeginTrans, so taking the number happens outside the database transaction
        ' that Errori later rolls back.
        AggiornaProgressivoPrimaNota(NrTransazione)
        ' Writing the new number back to the form means a second save from this form takes the
        ' edit path and rewrites these rows instead of adding another entry.
        Numerotransazione.Text = NrTransazione
        ' Opened only to append rows; nothing is read from it.
        TblOutput = "select * from partitadoppia where idtransazione =0"

        ' Opened before On Error GoTo Errori, so a failure to open the recordset throws to the
        ' caller. By then Numerotransazione already shows the new number.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' From here on, a failing field assignment or Update jumps to Errori, which shows the
        ' error instead of the record number and rolls back the rows already written.
        On Error GoTo Errori
        ' The transaction opens only after the recordset is open. InTransazione records it, so
        ' Errori knows to roll back and Errori1 knows whether to commit.
        cn.BeginTrans()
        InTransazione = True
        ' A negative gross amount records a reversal.
        If grossbirr.Text < 0 Then GoTo condizione2

        ' Transfers row. The money leaves the transfers account, so a positive entry puts both the
        ' local amount and the euro amount on the withdrawal side.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        If Check3.CheckState = 1 Then
            rrcd4.Fields("Description").Value = Description.Text
        End If

        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers_C
        ' IdGruppo is looked up from the account just assigned, so it must stay after idconto.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        ' Badge is written only for accounts that use badges; otherwise the column keeps its
        ' default.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        ' All four amount columns are set to 0 before the branches fill one side. This way every
        ' column holds a number when the sign checks compare it with 0.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The local amount is the gross paid out in the sending currency. For currency id 1001
        ' it stays 0 here and is copied from the euro column further down.
        If C_Valuta_2_C <> 1001 Then
            ' Adding 0 turns the text into a number before it reaches the field.
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text + 0
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' Check1 picks which euro amount leaves the transfers account: the exchanged euros or
        ' the net transferred euros.
        If Check1.CheckState = 1 Then
            ' Example: CambiatiInforEuro 200 with Check1 set gives europrelievi 200.00. With
            ' Check1 clear the row takes NetTransferred instead, and CambiatiInforEuro then
            ' reaches the rows only through the rate, Somma and ValoreFinale.
            rrcd4.Fields("europrelievi").Value = CambiatiInforEuro.Text + 0
        Else
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text + 0
        End If
        ' The currency 1001 test further down reads this field, not C_Valuta_2_C, so IdValuta must
        ' be set before that test runs.
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True
        ' New entries are stored under Id_SedeGlobale, and fine later passes that same value to
        ' P_AggiornaLoco.
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        ' The number taken at condizione1, which matches the number the form now shows.
        rrcd4.Fields("numerotransazione").Value = NrTransazione
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        ' C_SedeC may have been replaced by the project's sede at the top of the procedure.
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo Errori
        ' Keeps every amount column non-negative: a negative amount is moved, with its sign
        ' flipped, to the opposite column. In each pair the withdrawal check runs before the
        ' deposit check, and a moved value is positive, so the second check never moves it
        ' back.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            ' Example: a europrelievi of -200 becomes eurodepositi 200 and europrelievi 0. The
            ' deposit check that follows then sees 200 and leaves it in place.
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
        On Error GoTo Errori
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency id 1001 the local columns mirror the euro columns. This step comes
        ' after the sign swap so it copies the final sides. It comes before the report amounts
        ' because those are computed from the local columns.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            ' Example: with currency 1001 and europrelievi 200, importoprelievi becomes 200,
            ' replacing the 0 written when the local amount was filled.
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by 0 leaves DValuta and AValuta at zero for any numeric amount.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Report amounts are the local amounts times the report rate for the row's currency,
        ' report date and project.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' IsoValuta carries the project's report currency, not the row's own currency.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        ' TassoCambio is the inverse of the report rate, and it is left untouched when no rate
        ' is found.
        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            ' Example: a report rate of 0.02 stores a TassoCambio of 50.
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        ' Each row is committed before AddNew starts the next one.
        rrcd4.Update()
        ' Bank row. It has the same project, dates and sede fields as the transfers row, with the
        ' money arriving on the deposit side.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        If Check3.CheckState = 1 Then
            rrcd4.Fields("Description").Value = Description.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        ' Bank row: received in local currency and Somma in euros, both on the deposit side.
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' received goes in as typed, so on a positive entry the bank row's local deposit
            ' matches the received field exactly.
            rrcd4.Fields("importodepositi").Value = received.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' Example: received 9900 at a rate of 50 gives Somma 198.00 here.
        rrcd4.Fields("eurodepositi").Value = Somma
        rrcd4.Fields("europrelievi").Value = 0
        ' Every row of a new entry shares Id_SedeGlobale and NrTransazione, and that pair is what
        ' ties them into one entry.
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTransazione
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

        ' On this row the checks move amounts to the withdrawal side only when received or Somma
        ' is negative.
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
        On Error GoTo Errori
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Same report computation as on the transfers row. On a bank row that was not swapped,
        ' only Darerendiconto is nonzero.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' The charge row is written only when Bankcharges is numeric and not empty; otherwise
        ' the entry has two rows.
        If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then GoTo fine

        ' Charge row. It books the bank's charge on the charges account, deposit side, under the
        ' same entry number and sede as the two rows above.
        rrcd4.AddNew()

        ' The charge row takes its project from the charges account instead of 10000001. It is
        ' the only row that sets IdProgettoAdmin.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        ' On this row only, a fixed description replaces Description.Text.
        rrcd4.Fields("Description").Value = "Bank service charge for trasfers from H.Q."
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' Example: Bankcharges 100 gives importodepositi 100, while the euro side takes
            ' ValoreFinale, for instance 2.00.
            rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro side of the charge row is ValoreFinale, while the local side is Bankcharges
        ' as typed.
        rrcd4.Fields("eurodepositi").Value = ValoreFinale
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTransazione
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        ' A positive entry can still produce a negative ValoreFinale when Somma exceeds the euros
        ' exchanged. Example: 200.00 exchanged and Somma 201.00 give -1.00, which these checks
        ' turn into europrelievi 1.00.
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
' Reached with or without a charge row. It commits the rows, shows the new number and calls
' P_AggiornaLoco for the global sede before the correction.
fine:
        ' The recordset is closed before the commit, and every row it added has already been sent
        ' by its own Update.
        rrcd4.Close()
        ' The commit for this path happens here rather than at Errori1. Clearing InTransazione
        ' keeps Errori1 from committing again and keeps Errori from rolling back rows that are
        ' already committed.
        cn.CommitTrans()
        InTransazione = False
        Numerotransazione.Text = NrTransazione
        ' S_InfoRcdNr supplies the text shown before the number.
        MsgBox(S_InfoRcdNr() & NrTransazione)
        ' Runs after the commit. If it fails, Errori finds no open transaction and the saved rows
        ' stay in place.
        P_AggiornaLoco(NrTransazione, Id_SedeGlobale)
        ' Skips the edit and reversal code and goes straight to the closing and correction steps.
        GoTo Errori1

condizione0:
        ' Editing a negative entry goes to condizione4, which rewrites it as a reversal.
        If grossbirr.Text < 0 Then GoTo condizione4
        ' Errors from here jump to Errori, which shows the message and resumes at the
        ' correction.
        On Error GoTo Errori
        ' An edit rewrites the whole entry. Every row of this number for Sede_Passaggio is
        ' deleted, and the rows are inserted again from the form, in one transaction that
        ' Errori rolls back.
        cn.BeginTrans()
        InTransazione = True
        ' Both the delete and the select that follows are built as plain text, with the converted
        ' number and the sede pasted in.
        TblOutput = "delete FROM PartitaDoppia "
        TblOutput += " WHERE NumeroTransazione = "
        ' CDbl converts the text before it is pasted into the SQL. Non-numeric text throws here,
        ' before the delete runs. Errori then rolls back with nothing deleted, the correction's
        ' own CDbl throws again, and the procedure ends on that second error.
        TblOutput &= CDbl(Numerotransazione.Text)
        TblOutput += " and idsede = "
        ' Sede_Passaggio is pasted in as it stands. The delete has no account filter, so it
        ' removes every row of this number and sede, including the charge row.
        TblOutput &= Sede_Passaggio
        EseguiSqlComm(TblOutput)
        ' Reopened after the delete, so it holds no rows of this entry and is used only to
        ' append.
        TblOutput = "select * FROM PartitaDoppia "
        TblOutput += " WHERE NumeroTransazione = "
        TblOutput &= CDbl(Numerotransazione.Text)
        TblOutput += " and idsede = "
        TblOutput &= Sede_Passaggio
        ' Unlike the new-entry path, this open comes after On Error GoTo Errori, so a failure to
        ' open goes to Errori.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' Edited rows keep the number already shown on the form rather than taking a new one.
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        ' Edited rows keep Sede_Passaggio as their sede, while new entries are stored under
        ' Id_SedeGlobale.
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' The edit path takes grossbirr as typed. For currency 1001 the value stays 0 until
            ' the euro columns are copied over it.
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' This first value is replaced by the Check1 test below, which decides the withdrawal that
        ' is stored.
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text
        If Check1.CheckState = 1 Then
            rrcd4.Fields("europrelievi").Value = CambiatiInforEuro.Text + 0
        Else
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text + 0
        End If
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' Bank row of the edit. It has the same amounts as the new-entry bank row, stored under
        ' Sede_Passaggio and the form's number.
        rrcd4.AddNew()
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idsede").Value = Sede_Passaggio

        rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importodepositi").Value = received.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' Somma was recomputed at the start from the current form values, so the rewritten bank
        ' row reflects the edited received field.
        rrcd4.Fields("eurodepositi").Value = Somma
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()


        ' Without charges the edit ends with two rows and goes straight to the correction.
        If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then GoTo condizione3

        ' Charge row of the edit. Unlike the new-entry charge row, it sets its number and sede
        ' first and uses a shorter fixed description.
        rrcd4.AddNew()
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idsede").Value = Sede_Passaggio

        ' Progetto_Collegato is given C_ContoSpese_C directly, as on the positive new entry.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = "Bank service charge for trasfers "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("importoprelievi").Value = 0
        ' ValoreFinale comes from the same calculation as on a new entry, so an edit that changes
        ' received or CambiatiInforEuro also changes the euro amount of the charge.
        rrcd4.Fields("eurodepositi").Value = ValoreFinale
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' A positive edit does not call P_AggiornaLoco. Only the new-entry paths and a
        ' negative edit with charges call it.
        GoTo condizione3

' Negative new entry. The amounts are negated so the rows land on the opposite sides from a
' positive entry. Example: grossbirr -10000, CambiatiInforEuro -200 and received -9900 give a rate
' of 50, Somma -198 and ValoreFinale -2. The transfers account then gets a 200 euro deposit, the
' bank a 198 withdrawal, and the charge row, after the sign swap, a 2 withdrawal.
condizione2:
        ' Reached from condizione1 with rrcd4 already open and the transaction already started, so
        ' the reversal rows join that same transaction.
        rrcd4.AddNew()
        ' Number and sede are set first on this row, with the same values as on the positive new
        ' entry.
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTransazione
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' Example: grossbirr -10000 gives importodepositi 10000, which is already positive, so
            ' the checks below leave it.
            rrcd4.Fields("importodepositi").Value = grossbirr.Text * -1
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        If Check1.CheckState = 1 Then
            ' Example: CambiatiInforEuro -200 with Check1 set gives eurodepositi 200.
            rrcd4.Fields("eurodepositi").Value = (CambiatiInforEuro.Text + 0) * -1
        Else
            rrcd4.Fields("eurodepositi").Value = (NetTransferred.Text + 0) * -1
        End If
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo Errori
        ' When the reversal is typed with negative amounts, these checks find nothing to move on
        ' this row, because the negations above have already made the amounts positive.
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' Reversal bank row. The money leaves the bank, so both amounts are negated onto the
        ' withdrawal side.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' Example: received -9900 gives importoprelievi 9900.
            rrcd4.Fields("importoprelievi").Value = received.Text * -1
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' Example: Somma -198.00 gives europrelievi 198.00.
        rrcd4.Fields("europrelievi").Value = Somma * -1
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTransazione
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' Without charges the reversal ends after two rows.
        If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then GoTo fine1

        ' Reversal charge row, with its own fixed description. Its number and sede are set further
        ' down.
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = "Bank service charge to change currency"
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        ' Progetto_Collegato reads the idconto just assigned, so this assignment must stay after
        ' it. That account is C_ContoSpese_C, the same one the positive charge row passes
        ' directly.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        rrcd4.Fields("Definito").Value = True
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' Bankcharges goes in as typed. Example: -100 becomes importoprelievi 100 after the
            ' checks below, while a positive value stays on the deposit side.
            rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' Example: ValoreFinale -2.00 becomes europrelievi 2.00 after the checks below.
        rrcd4.Fields("eurodepositi").Value = ValoreFinale
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        ' Of the two number assignments, the second one is stored: NrTransazione, which
        ' condizione1 also wrote back to Numerotransazione.
        rrcd4.Fields("numerotransazione").Value = NrTransazione
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
' Unlike the positive new entry, no message with the record number is shown here.
fine1:
        ' Unlike fine, no CommitTrans runs here. InTransazione stays set, so P_AggiornaLoco runs
        ' inside the open transaction and Errori1 commits afterwards.
        rrcd4.Close()
        Numerotransazione.Text = NrTransazione
        ' Because the transaction is still open, a failure in this call makes Errori roll back the
        ' whole reversal.
        P_AggiornaLoco(NrTransazione, Id_SedeGlobale)
        GoTo Errori1

' Negative edit: the same delete-and-rewrite as condizione0, with the negated amounts of
' condizione2.
condizione4:
        On Error GoTo Errori
        ' Starts the transaction for the delete and the rewrite. Errori1 commits it, or Errori
        ' rolls it back after a failure.
        cn.BeginTrans()
        InTransazione = True
        TblOutput = "delete  FROM PartitaDoppia "
        TblOutput += " WHERE NumeroTransazione = "
        ' Same conversion as in the positive edit: non-numeric text throws before the delete runs.
        TblOutput &= CDbl(Numerotransazione.Text)
        TblOutput += " and idsede = "
        TblOutput &= Sede_Passaggio
        EseguiSqlComm(TblOutput)
        TblOutput = "SELECT * FROM PartitaDoppia "
        TblOutput += " WHERE NumeroTransazione = "
        TblOutput &= CDbl(Numerotransazione.Text)
        TblOutput += " and idsede = "
        TblOutput &= Sede_Passaggio
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' Example: grossbirr -10000 becomes a local deposit of 10000 on the transfers account,
            ' as on a new reversal.
            rrcd4.Fields("importodepositi").Value = grossbirr.Text * -1
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        If Check1.CheckState = 1 Then
            rrcd4.Fields("eurodepositi").Value = (CambiatiInforEuro.Text + 0) * -1
        Else
            rrcd4.Fields("eurodepositi").Value = (NetTransferred.Text + 0) * -1
        End If

        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' Bank row of the negative edit, with the same negated amounts as the new reversal.
        rrcd4.AddNew()
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idsede").Value = Sede_Passaggio

        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True

        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = received.Text * -1
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' Somma already reflects the edited received value, and it is negated here as on the new
        ' reversal.
        rrcd4.Fields("europrelievi").Value = Somma * -1

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()


        ' Without charges, the negative edit jumps to condizione3 with rrcd4 still open.
        If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then GoTo condizione3
        ' Charge row of the negative edit. Its fixed description is the same as the new reversal's
        ' apart from a trailing space.
        rrcd4.AddNew()
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = "Bank service charge to change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        ' As on the new reversal, the project comes from the account just set.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        'DataReport
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        rrcd4.Fields("Definito").Value = True
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            ' Bankcharges goes in as typed, so the sign checks decide its side, as on the new
            ' reversal.
            rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = ValoreFinale
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Numerotransazione.Text
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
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
        On Error GoTo Errori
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

        If Not IsNt(F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)) Then
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        End If
        rrcd4.Update()
        ' Closed before P_AggiornaLoco, while the transaction is still open. Errori1 commits it
        ' afterwards.
        rrcd4.Close()
        ' Reached only when a charge row was written. Without charges this path jumps to
        ' condizione3 and skips this call.
        P_AggiornaLoco(Numerotransazione.Text, Sede_Passaggio)

' Every path that saved rows ends here, and so does Errori after an error.
condizione3:
' Two labels mark the same spot, so GoTo condizione3 and Resume Errori1 both land here.
Errori1:
        ' Close_rrcd runs here, before the commit, and again once the correction is done.
        Close_rrcd()
        ' Only the edit paths and the new reversal reach this point with a transaction open. fine
        ' has already committed, and Errori has already rolled back.
        If InTransazione Then cn.CommitTrans()
        InTransazione = False

        ' Rounding correction: sums euro deposits minus euro withdrawals for this entry and
        ' sede. The entry is in balance when the sum is 0.
        TblOutput = "SELECT "
        ' Example: a transfers withdrawal of 200.00, a bank deposit of 198.00 and a charge deposit
        ' of 2.00 sum to 0, so that entry needs no correction.
        TblOutput += " sum(eurodepositi-europrelievi) as differenza,"
        TblOutput += " NumeroTransazione,"
        TblOutput += " idsede"
        TblOutput += " FROM PartitaDoppia "
        TblOutput += " where "
        ' Only rows whose report date and transaction date are both after
        ' DataStartElaborazioneCambi() count, so older entries are never corrected here. The
        ' value is pasted into the SQL text, so it must already be a literal the database
        ' accepts.
        TblOutput += " ( DataReport >  " & DataStartElaborazioneCambi()
        TblOutput += ") and ("
        TblOutput += " DataTransazione "
        TblOutput += " > " & DataStartElaborazioneCambi()
        TblOutput += " ) "
        TblOutput += " and "
        ' Numerotransazione holds the new number on the new-entry paths and the edited number
        ' otherwise, so both kinds of entry are checked.
        TblOutput += " ( numerotransazione = " & CDbl(Numerotransazione.Text) & ")"
        TblOutput += " and "
        ' The filter uses Sede_Passaggio, while new entries are stored under Id_SedeGlobale. A new
        ' entry's rows are found only when the two hold the same value.
        TblOutput += " ( idsede = " & Sede_Passaggio & ")"
        TblOutput += " group BY "
        TblOutput += " NumeroTransazione,"
        TblOutput += " idsede"
        TblOutput += " having"
        ' Zero sums and null sums both fail these tests, so a balanced entry returns no row.
        TblOutput += " sum(eurodepositi-europrelievi) > 0 "
        TblOutput += " or "
        TblOutput += " sum(eurodepositi-europrelievi) < 0 "
        TblOutput += " ORDER BY "
        TblOutput += " NumeroTransazione,"
        TblOutput += " idsede"
        ' Opened after the commit, so the sum reads the saved rows. When Errori has rolled an edit
        ' back, those are the rows of the old entry.
        rrcd10.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Passi = 0
        Passo_attuale = 0
        Differenza = 0
        ' The query is filtered to one number and one sede and grouped by them, so it returns
        ' at most one row and the loop runs once or not at all.
        Do While Not rrcd10.EOF
            NrTransRiga = rrcd10.Fields("numerotransazione").Value
            C_idsede = rrcd10.Fields("idsede").Value
            ' The having clause drops null sums, so the value read here is never null.
            Differenza = rrcd10.Fields("Differenza").Value

            If IsNt(Differenza) = False Then
                sql = "select idtransazione, "
                ' A negative sum means the euro withdrawals exceed the deposits, so the gap is
                ' added to the smallest positive deposit row. Example: deposits of 198.00 and
                ' 2.00 against a withdrawal of 200.01 give -0.01, so the 2.00 row becomes
                ' 2.01.
                If Differenza < 0 Then
                    sql += vbCrLf & " eurodepositi"
                    sql += vbCrLf & " from PartitaDoppia "
                    sql += vbCrLf & " where "
                    ' NrTransRiga and C_idsede come from the sum row, so the update touches the
                    ' same entry that the sum covered.
                    sql += vbCrLf & " NumeroTransazione = " & NrTransRiga
                    sql += vbCrLf & " and idsede = " & C_idsede
                    ' Only positive deposits qualify, so a row whose deposit side is 0 is never
                    ' chosen.
                    sql += vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                    ' Ascending order puts the smallest deposit first, and only that one row is
                    ' changed.
                    sql += vbCrLf & " order by eurodepositi "
                    ' rrcd13 is opened in either branch and closed once, after both.
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    ' When no row matches, the difference is left in place.
                    If Not rrcd13.EOF Then
                        rrcd13.MoveFirst()
                        ' Only the euro column is changed. The local amount and the report
                        ' amounts of the row keep their saved values.
                        rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + (Differenza * -1)
                        ' This update runs after the commit and outside any transaction, so it
                        ' stays saved even if a later step fails.
                        rrcd13.Update()
                    End If
                Else
                    ' A positive sum means the deposits exceed the withdrawals, so the gap is
                    ' added to the smallest nonzero withdrawal row. Example: deposits of
                    ' 200.01 against a withdrawal of 200.00 give 0.01, so that row becomes
                    ' 200.01.
                    sql += vbCrLf & " EuroPrelievi"
                    sql += vbCrLf & " from PartitaDoppia "
                    sql += vbCrLf & " where "
                    sql += vbCrLf & " NumeroTransazione = " & NrTransRiga
                    sql += vbCrLf & " and idsede = " & C_idsede
                    ' Rows written by this procedure keep their withdrawals non-negative, so for
                    ' them the first row in ascending order is the smallest positive withdrawal.
                    sql += vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                    sql += vbCrLf & " order by europrelievi "
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd13.EOF Then
                        rrcd13.MoveFirst()
                        ' Adding Differenza unchanged raises the withdrawal total until it meets
                        ' the deposits.
                        rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + (Differenza)
                        rrcd13.Update()
                    End If
                End If

                rrcd13.Close()
            End If

            rrcd10.MoveNext()

        Loop
        Close_rrcd()

        ' Returns here so that the normal path does not run on into Errori.
        Exit Sub

' After any error the user sees the message, the row being added is dropped, the rows written are
' rolled back (an edit keeps the entry as it was), and the correction still runs once.
Errori:
        ' The message appears once for each error. A failure that repeats after the resume shows a
        ' second message and then ends the procedure.
        MsgBox(Err.Description)
        ' On a second error InTransazione is already False, because the same pass that set
        ' B_Ripreso also cleared it and Errori1 opens no transaction. Exiting here therefore
        ' leaves no transaction of this procedure open.
        If B_Ripreso Then Exit Sub
        B_Ripreso = True
        ' A State of 0 means the recordset is closed, so CancelUpdate is tried only on an open
        ' one.
        If rrcd4.State <> 0 Then
            ' A nonzero EditMode means an AddNew is still pending. Cancelling it drops the
            ' half-built row before the rollback.
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
        End If
        ' A failure after fine's commit, such as in P_AggiornaLoco, finds InTransazione False here
        ' and keeps the committed rows.
        If InTransazione Then cn.RollbackTrans()
        InTransazione = False
        ' Resume clears the error and continues at Errori1, so the correction runs with
        ' Numerotransazione as it stands. On a failed new entry, that text already holds the
        ' number taken at condizione1.
        Resume Errori1

    End Sub
End Class
