' Posts a corrected transfer to the partitadoppia table as a group of double-entry rows that share
' one transaction number. Aggiorna_Lgg first derives summary values into shared C_ variables from
' the form's amount boxes. It then either takes a fresh number from AggiornaProgressivoPrimaNota
' or deletes the rows already stored under the current number for site C_sede_1. Next it appends
' rows through the recordset rrcd4: a row on F_ContoInvii, a row on C_contobanca, a charge row
' when TransfersChargeValuta has text, and an extra pair when C_Valuta_1 is not 1001. Every row
' splits its amounts into deposit and withdrawal columns by sign and gets report values from
' F_TassoRendiconto. On failure, any pending AddNew is cancelled and the error is raised again to
' the caller.
Partial Class TransfersALocoCorrezione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads AmountInCurrency (account-currency amount), TransfersChargeValuta (account-currency
    ''' charge), NetTransferred and grossTransferred. The box subtractions below rely on late-bound
    ''' conversion of the text to numbers, so a box that does not parse raises an error.
    ''' </summary>
    Private Sub Aggiorna_Lgg()

        ' Transaction number written to every row of the group; on the new-entry path it is passed
        ' to AggiornaProgressivoPrimaNota, on the edit path it is read back from
        ' Numerotransazione.
        Dim nrTransazione As Double

        ' Runs before either path opens rrcd4 below; an ADODB Recordset that is still open cannot
        ' be opened again.
        Call Close_rrcd()
        ' Currency id 1001 sends the transfer to the F_ContoInvii account; every other id uses
        ' F_ContoTransfers, the same account that the extra pair at the end credits.
        If C_Valuta_1 = 1001 Then

            C_ContoTransfers = F_ContoInvii()
        Else
            C_ContoTransfers = F_ContoTransfers()

        End If

        ' Going by its arguments, CaricaValore fetches nomeconto from Conti for idconto =
        ' C_ContoTransfers, so Combo4 names the account just chosen.
        Combo4.Text = CaricaValore("Conti", "nomeconto", "idconto", C_ContoTransfers)

        ' A blank charge becomes the text "0,00" so the subtractions below always have a number to
        ' work with; the later IsNt checks on this box see that text, not an empty box.
        If IsNt(TransfersChargeValuta.Text) Then TransfersChargeValuta.Text = "0,00"

        ' Account-currency net divided by the rounded NetTransferred. Example: amount 1000, charge
        ' 10, NetTransferred 495.004 rounds to 495.00, so C_tasso = 990 / 495 = 2. If
        ' NetTransferred rounds to zero, the Double division gives Infinity (or NaN when the
        ' numerator is also zero) instead of raising.
        C_tasso = (AmountInCurrency.Text - TransfersChargeValuta.Text) / Math.Round(CDbl(NetTransferred.Text), 2)
        C_Transferred = FormatNumber(Math.Round(CDbl(NetTransferred.Text), 2), 2)
        ' Net received in account currency, rounded to cents: 1000 - 10 = 990 in the example.
        C_received = Math.Round((AmountInCurrency.Text - TransfersChargeValuta.Text), 2)

        'Conto spese bancarie nella valuta del conto
        If C_Valuta_1 > 1001 Then
            ' For currency ids above 1001 the bank charge is read from Transfercharges. For 1001
            ' and any lower id it is read from TransfersChargeValuta.
            C_bank = Transfercharges.Text
        Else
            C_bank = TransfersChargeValuta.Text
        End If
        ' C_Transferred ends as the account-currency net with two decimals, 990.00 in the example.
        C_Transferred = FormatNumber(AmountInCurrency.Text - TransfersChargeValuta.Text, 2)

        'Zero spese
        If grossTransferred.Text = Math.Round(CDbl(NetTransferred.Text), 2) Then
            ' When gross equals the rounded net (for example gross 495 and net 495.004), nothing
            ' was charged. The received amount becomes the full AmountInCurrency and C_bank
            ' becomes 0.
            C_received = FormatNumber(AmountInCurrency.Text, 2)
            C_bank = 0
        End If

        ' Aggiungi su rendiconto

        On Error GoTo err_save


        ' A transaction number of "-1" posts nothing. An empty number takes the new-entry path;
        ' any other number takes the edit path. A failed step stops the save, so the later rows
        ' are not written.
        If Not IsNt(Numerotransazione.Text) And Numerotransazione.Text = "-1" Then

        Else


            ' New-entry path: the date is checked against the global site, a number is drawn, and
            ' rrcd4 is opened for appending.
            If IsNt(Numerotransazione.Text) Then
                ' Start and end of the check are the same date. A rejected date shows S_WrongDate
                ' and leaves before any number is drawn or any row is touched. Text that CDate
                ' cannot parse jumps to err_save instead.
                If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Iddate.Focus()
                    Exit Sub
                End If

                ' Numbering happens only after the date passed, so a rejected save consumes no
                ' number.
                Call AggiornaProgressivoPrimaNota(nrTransazione)


                ' The new number is shown at once, so a second save of the same form takes the
                ' edit path and replaces these rows.
                Numerotransazione.Text = nrTransazione

                ' The select only serves to open rrcd4 on partitadoppia for AddNew; no returned
                ' row is read.
                TblOutput = "select * from partitadoppia where idtransazione =0"
                ' A keyset cursor with pessimistic locking on connection cn lets AddNew and Update
                ' write rows through this recordset.
                rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                rrcd4.AddNew()

                ' New rows go under the global site; every row below takes its idsede from
                ' C_sede_1.
                C_sede_1 = Identificasede.Id_SedeGlobale
            Else

                ' The edit path checks the date against C_sede_1, the site the existing rows are
                ' deleted and rewritten under, not against the global site.
                If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, C_sede_1) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Iddate.Focus()
                    Exit Sub
                End If

                ' Clears the old group before rewriting it. Only rows with this number and site
                ' C_sede_1 are removed, so the same number under another site stays.
                TblOutput = "delete FROM PartitaDoppia "
                TblOutput = TblOutput & " WHERE NumeroTransazione = "
                ' CDbl runs before anything is deleted, so a non-numeric box raises and reaches
                ' err_save with the old rows intact.
                TblOutput = TblOutput & CDbl(Numerotransazione.Text) & " and idsede = " & C_sede_1
                cn.Execute(TblOutput)

                ' The edit path keeps the existing number, so the rewritten rows replace the
                ' deleted ones under the same key.
                nrTransazione = Numerotransazione.Text

                TblOutput = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                rrcd4.AddNew()

            End If

            '******************************+
            'conto spese
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Descrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' Account-currency deposit: the gross amount, replaced by amount minus charge when the
            ' charge box has text (1000 - 10 = 990).
            rrcd4.Fields("importodepositi").Value = AmountInCurrency.Text
            If Not IsNt(TransfersChargeValuta.Text) Then
                rrcd4.Fields("importodepositi").Value = AmountInCurrency.Text - TransfersChargeValuta.Text + 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0

            ' Euro-column deposit is NetTransferred rounded to cents, 495.00 for 495.004.
            rrcd4.Fields("eurodepositi").Value = Math.Round(CDbl(NetTransferred.Text), 2)
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("IdValuta").Value = C_Valuta_1

            ' The four checks below move a negative value to the opposite column as a positive
            ' one, so each side of a row ends non-negative. Example: amount 10 and charge 60 give
            ' importodepositi -50; the withdrawal check finds 0, then the deposit check sets
            ' importoprelievi 50 and importodepositi 0. The same swap is repeated on every row
            ' below.
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("idsede").Value = C_sede_1
            ' The number and idsede together form the key that the delete on the edit path uses to
            ' find this group again.
            rrcd4.Fields("numerotransazione").Value = nrTransazione
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

            ' While the badge is checked and set, errors are ignored instead of reaching err_save,
            ' so a row can be saved without a badge; the handler is restored right after.
            On Error Resume Next

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo err_save

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            ' For currency id 1001 the account-currency columns are overwritten with the euro
            ' columns. In the example this row's importodepositi becomes 495, not 990.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


            ' Report-currency debit and credit multiply the account-currency columns by
            ' F_TassoRendiconto for the row's currency, report date and project. The same rate is
            ' fetched again for each of the three fields that use it.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)




            ' ISO code of the project's report currency, not of the row's own IdValuta.
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            ' Stores the reciprocal of the report rate: a rate of 0.5 is stored as 2.
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            ' Each Update commits its row before the next AddNew. Rows already committed stay in
            ' the table if a later step fails, because err_save cancels only the pending row.
            rrcd4.Update()

            'conto transfer
            rrcd4.AddNew()
            ' Second row: a withdrawal from C_contobanca of the gross amount, AmountInCurrency in
            ' account currency and grossTransferred in the euro columns.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Descrizione.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_contobanca
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta_1
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("importoprelievi").Value = AmountInCurrency.Text
            ' With the charge row this balances the euro columns. Gross 500 withdrawn equals net
            ' 495 deposited on the first row plus the 5 charged on the charge row.
            rrcd4.Fields("europrelievi").Value = grossTransferred.Text

            ' The same sign swap as on the first row: a negative amount, for example -200, becomes
            ' a deposit of 200.
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If

            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            rrcd4.Fields("idsede").Value = C_sede_1
            rrcd4.Fields("numerotransazione").Value = nrTransazione
            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

            On Error Resume Next

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            On Error GoTo err_save

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            ' For currency 1001 the account-currency columns again copy the euro columns, so this
            ' row's withdrawal becomes grossTransferred (500), not AmountInCurrency.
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


            ' Second row committed. The first two rows are always written once the save gets past
            ' the date check and the delete.
            rrcd4.Update()

            '***********************************
            'spese bancarie


            If Not IsNt(TransfersChargeValuta.Text) Then

                ' Charge row, written only when the charge box has text. Its idsede and number are
                ' set first, like the other rows of the group.
                rrcd4.AddNew()
                rrcd4.Fields("idsede").Value = C_sede_1
                rrcd4.Fields("numerotransazione").Value = nrTransazione

                ' Unlike the other rows, the project comes from the charge account C_ContoSpese
                ' through Progetto_Collegato, and IdProgettoAdmin is set from C_Contatto.
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese)
                rrcd4.Fields("dataTransazione").Value = Iddate.Text
                rrcd4.Fields("dataFattura").Value = Iddate.Text
                rrcd4.Fields("Description").Value = Descrizione.Text
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("idconto").Value = C_ContoSpese
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("DataReport").Value = Iddate.Text
                rrcd4.Fields("IdValuta").Value = C_Valuta_1
                rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("Definito").Value = True

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                rrcd4.Fields("importoprelievi").Value = 0
                ' Account-currency deposit is the charge itself (10 in the example). Together with
                ' 990 on the first row it matches the 1000 withdrawn on the second row.
                rrcd4.Fields("importodepositi").Value = TransfersChargeValuta.Text
                ' Euro-column charge is gross minus rounded net: 500 - 495.00 = 5.00. If gross is
                ' below net the result is negative, and the swap below moves it to europrelievi.
                rrcd4.Fields("eurodepositi").Value = Math.Round(grossTransferred.Text - Math.Round(CDbl(NetTransferred.Text), 2), 2)


                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                On Error Resume Next

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = N_Badge
                End If

                On Error GoTo err_save

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                ' For currency 1001 this row's account columns become the euro difference (5.00)
                ' rather than the charge typed in account currency.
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

                ' Charge row committed; with it the euro deposits of the group equal the gross
                ' withdrawal.
                rrcd4.Update()
            End If

            '******************************************
            If C_Valuta_1 <> 1001 Then

                ' Extra pair for every currency id other than 1001. The first row deposits the net
                ' on F_ContoTransfers, and the second row withdraws the same net from
                ' F_ContoInvii. Together with the first row's deposit on F_ContoInvii, the net
                ' ends on F_ContoTransfers while F_ContoInvii nets to zero.
                rrcd4.AddNew()
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("dataTransazione").Value = Iddate.Text
                rrcd4.Fields("dataFattura").Value = Iddate.Text
                rrcd4.Fields("Description").Value = Descrizione.Text
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("idconto").Value = F_ContoTransfers()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("DataReport").Value = Iddate.Text

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                ' The same net figures as the first row: 990 in account currency and 495.00 in the
                ' euro columns.
                rrcd4.Fields("importodepositi").Value = AmountInCurrency.Text
                If Not IsNt(TransfersChargeValuta.Text) Then
                    rrcd4.Fields("importodepositi").Value = AmountInCurrency.Text - TransfersChargeValuta.Text + 0
                End If
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = Math.Round(CDbl(NetTransferred.Text), 2)
                rrcd4.Fields("europrelievi").Value = 0

                rrcd4.Fields("IdValuta").Value = C_Valuta_1

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("Definito").Value = True
                rrcd4.Fields("idsede").Value = C_sede_1
                rrcd4.Fields("numerotransazione").Value = nrTransazione
                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

                On Error Resume Next

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = N_Badge
                End If

                On Error GoTo err_save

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


                'contobanca
                rrcd4.AddNew()
                ' Second row of the extra pair: a withdrawal from F_ContoInvii that offsets the
                ' first row's deposit exactly.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("dataTransazione").Value = Iddate.Text
                rrcd4.Fields("dataFattura").Value = Iddate.Text
                rrcd4.Fields("Description").Value = Descrizione.Text
                rrcd4.Fields("Ref_Nr").Value = ""
                rrcd4.Fields("idconto").Value = F_ContoInvii()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("DataReport").Value = Iddate.Text

                rrcd4.Fields("IdValuta").Value = C_Valuta_1
                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("Definito").Value = True

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                rrcd4.Fields("importoprelievi").Value = AmountInCurrency.Text
                If Not IsNt(TransfersChargeValuta.Text) Then
                    rrcd4.Fields("importoprelievi").Value = AmountInCurrency.Text - TransfersChargeValuta.Text + 0
                End If
                rrcd4.Fields("europrelievi").Value = Math.Round(CDbl(NetTransferred.Text), 2)

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                rrcd4.Fields("idsede").Value = C_sede_1
                rrcd4.Fields("numerotransazione").Value = nrTransazione
                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

                On Error Resume Next

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = N_Badge
                End If

                On Error GoTo err_save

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

                ' Last row of the group committed.
                rrcd4.Update()
            End If


            Numerotransazione.Text = nrTransazione

        End If
        ' Keeps a successful run from falling into the error handler below.
        Exit Sub

err_save:
        ' The error goes back to Command1_Click, which shows it and stops before the save is
        ' announced and the form cleared.
        Dim ErrNumero As Integer = Err.Number
        ' Number and description are copied first, so the re-raise below carries the original
        ' error even after CancelUpdate has run.
        Dim ErrTesto As String = Err.Description
        ' Cancels only a row that was added but not yet updated; the test on State skips this when
        ' the failure came before rrcd4 was opened, for example from CDate or CDbl.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
        ' The caller receives the original error number and text.
        Err.Raise(ErrNumero, , ErrTesto)

exit_sub:
    End Sub

End Class
