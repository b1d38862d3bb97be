' Posts a currency transfer from the form's fields as up to three double-entry rows in the
' partitadoppia table, all under one transaction number. Aggiorna_Lgg_C first works out the
' received amount and the bank charge from the gross, charges and exchange-rate boxes, then gets
' or reuses the transaction number. It then writes a withdrawal row on the account from
' F_ProgettiCreditiOng and a deposit row on the bank account, plus a charge row on the expense
' account when a numeric charge is entered. Every row follows the same steps: amounts, sign
' normalisation, reporting-currency conversion, then Update, and a failed Update ends the posting
' at L1.
Imports System.Math
Partial Friend Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_Lgg_C()
        ' K holds the site written to every row and St_Valuta_Gg the shared transaction number.
        Dim K, St_Valuta_Gg, contapg As Double

        ' The competence site is looked up only for a project id above 10000001; otherwise
        ' C_SedeCompetenza_C keeps whatever value it already had.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)
        Else

        End If

        '****Bankcharges****
        If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
        ' Adding 0 makes the text boxes add as numbers, and an empty charges box counts as 0.
        ' Example: gross 1000 and charges 50 give 950, and at rate 25 C_received becomes 38.00.
        received.Text = grossbirr.Text + 0 - (If(IsNothing.IsNt(Bankcharges.Text), "0", Bankcharges.Text) + 0)
        C_received = received.Text / ExchangeRate_C.Text
        C_received = Math.Round(C_received, 2)

        ' C_Transferred is the converted amount entered on the form, rounded to cents, and it is
        ' the amount withdrawn in the first row.
        C_Transferred = Math.Round(CDec(CambiatiInforEuro.Text), 2)


        ' The charge is the rounding-consistent gap between what was sent and what arrived.
        ' Example: 40.00 - 38.00 = 2.00, so the second and third rows together equal the first
        ' row's withdrawal.
        C_bank = C_Transferred - C_received

        ' With no charges entered, the whole converted amount counts as received. This drops any
        ' gap left by dividing by the exchange rate.
        If IsNothing.IsNt(Bankcharges.Text) Then C_received = C_Transferred : C_bank = 0

        If IsNothing.IsNt(Bankcharges.Text) Then C_received = C_Transferred : C_bank = 0

        ' For currency 1001 the charge is taken straight from the gross and received boxes, with
        ' no conversion.
        If C_ValutaC = 1001 Then
            C_bank = grossbirr.Text + 0 - (received.Text + 0)
        End If

        Id_Progetto = C_progetto_Crendiconto_C
' The loop repeats until a transaction number exists, and it has no retry limit.
L0:
        K = Sede_Passaggio
        ' An empty box means a new progressive number is needed. St_Valuta_Gg is passed to
        ' AggiornaProgressivoPrimaNota, shown back in the box, and the global site replaces the
        ' transit site.
        If IsNothing.IsNt(Numerotransazione_C.Text) Then
            AggiornaProgressivoPrimaNota(St_Valuta_Gg)
            Numerotransazione_C.Text = St_Valuta_Gg
            K = Id_SedeGlobale
        Else
            ' An existing number is reused, so all rows posted here join that transaction.
            St_Valuta_Gg = Numerotransazione_C.Text

        End If
        If IsNothing.IsNt(St_Valuta_Gg) Then GoTo L0

        ' Filtering on idtransazione 0 opens the table only so rows can be added, with a keyset
        ' cursor and pessimistic locking.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' First row: the withdrawal from the account given by F_ProgettiCreditiOng, posted on
        ' project 10000001.
        rrcd4.AddNew()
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
        rrcd4.Fields("importodepositi").Value = 0
        ' Outside currency 1001, the local column gets the gross amount and the euro column gets
        ' the converted amount. For 1001, the gross goes to the euro column and the local column
        ' is filled from it later.
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text

            rrcd4.Fields("europrelievi").Value = C_Transferred
        Else
            rrcd4.Fields("importoprelievi").Value = 0

            rrcd4.Fields("europrelievi").Value = grossbirr.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0

        ' A negative amount moves to the opposite column as a positive value, so each pair holds
        ' at most one non-zero, non-negative figure. Example: europrelievi -40 becomes
        ' eurodepositi 40 with europrelievi 0. Deposits are checked before withdrawals, so a value
        ' just moved is not flipped back.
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
        rrcd4.Fields("idsede").Value = K
        rrcd4.Fields("numerotransazione").Value = St_Valuta_Gg
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        Id_Progetto = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C

        ' An empty admin site defaults to the competence site. Because the variable itself is
        ' changed, the later rows use the same value.
        If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1


        ' From here on, field assignment errors are ignored. Only the Err check after Update stops
        ' the posting.
        On Error Resume Next

        ' Presetting zero means these columns stay 0 even if the multiplication below fails while
        ' errors are ignored.
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the local columns copy the euro columns, so the reporting amounts
        ' below use the euro figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The reporting debit and credit are the local amounts times the rate F_TassoRendiconto
        ' returns for this currency, report date and reporting project.
        rrcd4.Fields("Darerendiconto").Value = (rrcd4.Fields("importodepositi").Value) * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = (rrcd4.Fields("importoprelievi").Value) * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        ' Records the ISO code of the project's reporting currency, not of the row's own currency.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        ' The stored rate is the reciprocal. Example: a reporting rate of 0.04 is saved as 25.
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' Clearing Err first means only an error raised by Update triggers the check. On failure
        ' the row is cancelled and the remaining rows are skipped, but rows already saved are
        ' kept.
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then MsgBox(Err.Description) : rrcd4.CancelUpdate() : GoTo L1

        ' Second row: the deposit of the received amount into the bank account, with the same
        ' transaction number and site.
        rrcd4.AddNew()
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
        rrcd4.Fields("Spunta").Value = Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importodepositi").Value = received.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0

        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro deposit is C_received, the rounded received amount, not the converted amount.
        rrcd4.Fields("eurodepositi").Value = C_received
        rrcd4.Fields("europrelievi").Value = 0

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

        rrcd4.Fields("idsede").Value = K
        rrcd4.Fields("numerotransazione").Value = St_Valuta_Gg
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

        rrcd4.Fields("Darerendiconto").Value = (rrcd4.Fields("importodepositi").Value) * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = (rrcd4.Fields("importoprelievi").Value) * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then MsgBox(Err.Description) : rrcd4.CancelUpdate() : GoTo L1

        ' The charge row is written only when the charges box holds a number.
        If Not IsNumeric(Bankcharges.Text) Or IsNothing.IsNt(Bankcharges.Text) Then GoTo L1
        rrcd4.AddNew()
        ' The charge row takes its project from the expense account, and its description adds the
        ' first 50 characters of the form description to "Oneri ".
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = "Oneri " & Strings.Left(Description.Text, 50)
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
        If C_ValutaC <> 1001 Then
            rrcd4.Fields("importodepositi").Value = Bankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0

        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' C_bank can come out negative when rounding makes received exceed transferred. The
        ' normalisation below then moves it to europrelievi.
        rrcd4.Fields("eurodepositi").Value = C_bank
        rrcd4.Fields("europrelievi").Value = 0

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

        rrcd4.Fields("idsede").Value = K
        rrcd4.Fields("numerotransazione").Value = St_Valuta_Gg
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

        rrcd4.Fields("Darerendiconto").Value = (rrcd4.Fields("importodepositi").Value) * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = (rrcd4.Fields("importoprelievi").Value) * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then MsgBox(Err.Description) : rrcd4.CancelUpdate() : GoTo L1
' Every posting path ends here, after success or after a failed Update, so Close_rrcd is called
' once the recordset has been opened.
L1:
        Close_rrcd()
        Exit Sub

' Shows the error text and resumes at L1 so that Close_rrcd still runs.
ERRORE: MsgBox(Err.Description) : Resume L1


    End Sub
End Class
