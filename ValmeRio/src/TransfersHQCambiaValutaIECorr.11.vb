' Posts a headquarters transfer that was exchanged into local currency as linked double-entry rows
' in partitadoppia. Aggiorna_Lgg_C first works out the local amount received, its
' reporting-currency value and the bank-charge value from the form's text boxes. It then appends a
' withdrawal row on the transfers account and a deposit row on the bank account. When charges are
' given, it also appends a charge row on the expense account. All rows share the transaction
' number, date, posting site and reporting project, and each takes its reporting amounts from
' F_TassoRendiconto; P_AggiornaLoco is then called with the same transaction number and site.
Partial Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared class fields are read and written here: C_SedeCompetenza_C and C_SedeAmm1 may be
    ''' filled in, and C_received, C_Transferred and C_bank hold the computed amounts after the
    ''' method returns.
    ''' </summary>
    Private Sub Aggiorna_Lgg_C()
        Dim m

        ' A reporting project above 10000001 replaces the competence site with that project's
        ' site; 10000001 itself, the idprogetto used on the transfer and bank rows, keeps the
        ' current site.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If
        ' Nothing is posted unless the exchange rate text is numeric, because the division below
        ' depends on it.
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
        ' Currency 1001 is given a rate of 1, so its local and reporting amounts coincide.
        If C_ValutaC = 1001 Then
            ExchangeRate_C.Text = 1
        End If
        ' The received amount is gross minus charges, with empty charges counted as zero, and
        ' adding 0 turns the text into a number; for example, gross 10000 and charges 200 give
        ' 9800.
        received.Text = Grossbirr.Text + 0 - (If(IsNothing.IsNt(Bankcharges.Text), 0, Bankcharges.Text + 0))
        ' The local amount is divided by the rate, so 9800 at a rate of 50 gives 196.00 after
        ' rounding.
        C_received = received.Text / ExchangeRate_C.Text
        C_received = Math.Round(C_received, 2)
        C_Transferred = Math.Round(CDec(CambiatiInforEuro.Text), 2)
        ' The charge in reporting currency is the transferred value minus the received value, so
        ' transferred 200 and received 196 give 4, and any rounding gap ends up on the charge row.
        C_bank = C_Transferred - C_received

        ' With no charges, the whole transferred value counts as received, so the first two rows
        ' match in reporting currency and no charge remains.
        If IsNothing.IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If

        ' For currency 1001 the charge is gross minus received, which equals the typed charge
        ' because no conversion applies.
        If C_ValutaC = 1001 Then
            C_bank = Grossbirr.Text + 0 - (received.Text + 0)
        End If


        Dim C_num_1 As Double
        ' Converting the text to Double raises an error for a non-numeric transaction number,
        ' before any row is appended.
        C_num_1 = Numerotransazione_C.Text

        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' Opened as a keyset with pessimistic locking so that AddNew and Update can append rows;
        ' the method reads nothing back from it.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The first row puts the gross local amount and the transferred reporting value on the
        ' transfers account as withdrawals.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoTransfers
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = C_Transferred

        ' These four checks keep each amount non-negative by moving a negative value to the
        ' opposite side as a positive one, so a prelievi of -50 becomes a depositi of 50.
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

        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = C_num_1
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        ' The administrative site falls back to the competence site when unset, and the value
        ' stays in C_SedeAmm1 for the bank and charge rows.
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1

        ' From here to the end of the method, errors are skipped and execution moves on to the
        ' next statement, so a failing field assignment or rate lookup leaves that field unchanged
        ' instead of stopping the posting.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the local amounts are replaced by the reporting amounts, so both
        ' column pairs hold the same values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The reporting debit and credit are the local amounts multiplied by the rate
        ' F_TassoRendiconto gives for this currency, report date and reporting project;
        ' TassoCambio stores the reciprocal of that rate.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' Update writes this row before AddNew starts the next one in the same recordset.
        rrcd4.Update()


        ' The bank row records the received local amount as a deposit, with C_received as its
        ' reporting deposit.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importodepositi").Value = received.Text
        rrcd4.Fields("eurodepositi").Value = C_received

        ' This is the same sign handling as on the transfers row.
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
        rrcd4.Fields("numerotransazione").Value = C_num_1
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If

        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1

        ' These are cleared here and worked out again below from the final local amounts.
        rrcd4.Fields("Darerendiconto").Value = 0
        rrcd4.Fields("AvereRendiconto").Value = 0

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
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()


        ' The charge row is written only for a numeric, non-empty charge; otherwise control jumps
        ' straight to the cleanup after it.
        If IsNumeric(Bankcharges.Text) = False Or IsNothing.IsNt(Bankcharges.Text) Then GoTo 1110

        rrcd4.AddNew()

        ' Unlike the first two rows, the project comes from the expense account, and
        ' IdProgettoAdmin is taken from C_Contatto.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = "Bank service charge for Transfers from H.Q."
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoSpese_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = C_ValutaC
        rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' The local charge is posted as a deposit, while its reporting value is C_bank.
        rrcd4.Fields("importodepositi").Value = Bankcharges.Text

        ' C_bank is negative when the received value is larger than the transferred value; the
        ' checks below then move it to europrelievi.
        rrcd4.Fields("eurodepositi").Value = C_bank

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
        rrcd4.Fields("numerotransazione").Value = C_num_1
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1


        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the local charge becomes C_bank, which at that point equals gross
        ' minus received.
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
1110:
        ' Close_rrcd runs both after the charge row and after the jump above, so each path ends
        ' with the same cleanup.
        Close_rrcd()


        On Error Resume Next
        ' P_AggiornaLoco receives the transaction number and posting site shared by every row
        ' written above.
        P_AggiornaLoco(C_num_1, Sede_Passaggio)
        ' This skips past the Errore block to the end of the method.
        GoTo fine12
Errore:
        MsgBox(Err.Description)
        Resume Next
fine12:
    End Sub
End Class
