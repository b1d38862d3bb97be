' Posts a head-office transfer as one double-entry transaction in partitadoppia.
' AggLgg_Trasf_HqToHq reads the gross, received, net and bank-charge boxes and derives the rate,
' the received share and the charge from them. After a date check, inside one connection
' transaction, it either deletes the rows of the transaction being edited or takes a new number.
' It then writes up to five rows through rrcd4: bank withdrawal, loan-account deposit, optional
' charge, and a send/receive pair. After the commit it shows the number, updates the
' partitadoppiaCollegate row and sets null amounts to zero across the table.
Partial Friend Class TransfersInviaPR
    Inherits System.Windows.Forms.Form
    
    Private Sub AggLgg_Trasf_HqToHq()
        Dim NumTrans As Double
        Dim SedeTrans As Double

        ' Non-numeric amounts end the method quietly, with no message and nothing written, so the
        ' caller gets no signal that the save did not happen.
        If Not IsNumeric(grossbirr.Text) OrElse Not IsNumeric(received.Text) OrElse Not IsNumeric(NetTransferred.Text) Then Exit Sub
        '
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)

        ' This and the numeric check above both run before any shared amount is computed, so an
        ' early exit leaves C_received, C_Transferred and C_bank as they were.
        If IsNt(NetTransferred.Text) = True Then Exit Sub

        ' The rate here is gross over net, rounded to 6 places. For example, gross 26000 and net
        ' 1000 give 26. The rounded value is read back from the box on the next line, so the
        ' displayed rate is the one used.
        ExchangeRate.Text = Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)

        ' The received amount is brought back to net units through that rate. For example,
        ' received 25610 / 26 = 985.00.
        C_received = CDbl(received.Text) / CDbl(ExchangeRate.Text)
        C_received = System.Math.Round(C_received, 2)

        C_Transferred = FormatNumber(NetTransferred.Text, 2)
        C_received = FormatNumber(C_received, 2)

        ' The charge is the part of the net amount that was not received. For example, 1000.00 -
        ' 985.00 = 15.00.
        C_bank = FormatNumber(C_Transferred - C_received, 2)
        ' With no bank charge typed, the whole net amount counts as received and the charge is 0.
        ' The same test at the charge row then skips that row entirely.
        If IsNt(Bankcharges.Text) = True Then
            C_received = C_Transferred
            C_bank = 0
        End If
        ValoreBanca = C_bank

        ' The date check runs before the error handler and the transaction start, so a rejected
        ' date leaves the table untouched and sends focus back to the balance date.
        If ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If

        ' Until the commit below, a failing row or rate lookup rolls back the delete and the rows
        ' already written, and the error goes to Command1_Click.
        On Error GoTo Errore
        ' Everything from here to CommitTrans is one unit. The delete of old rows and the new rows
        ' stand or fall together.
        cn.BeginTrans()
        ' A set N_transizione means an existing transaction is being re-saved. Its rows for site
        ' Sede_Passaggio are deleted and rewritten under the same number and site, so repeated
        ' saves replace the entry rather than duplicate it.
        If IsNt(N_transizione) = False Then
            NumTrans = N_transizione
            SedeTrans = Sede_Passaggio
            sql = "delete from partitadoppia "
            sql = sql & vbCrLf & (" where numerotransazione = " & N_transizione)
            sql = sql & vbCrLf & (" and  idsede = " & Sede_Passaggio)
            EseguiSqlComm(sql)
        Else
            ' NumTrans, as left after this call, is shown in the number box and stamped on every
            ' row below. New transactions are filed under the global site instead of
            ' Sede_Passaggio.
            AggiornaProgressivoPrimaNota(NumTrans)
            Me.Numerotransazione.Text = NumTrans
            SedeTrans = Identificasede.Id_SedeGlobale
        End If


        ' Only AddNew is used on this recordset, so the rows the query matches are never read. The
        ' keyset cursor and pessimistic lock make it updatable.
        TblOutput = "select * from partitadoppia where idtransazione =0"

        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()

        ' First row: the bank side of the transfer, as a withdrawal. Every row except the charge
        ' row is booked to project 10000001, while idprogettorendiconto carries the chosen
        ' reporting project.
        rrcd4.Fields.Item("idprogetto").Value = 10000001
        rrcd4.Fields.Item("dataTransazione").Value = Me.IdDataBilancio.Text
        rrcd4.Fields.Item("dataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataReport").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("Description").Value = Me.Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields.Item("Description").Value = Me.Description.Text
        rrcd4.Fields.Item("Ref_Nr").Value = ""
        rrcd4.Fields.Item("idconto").Value = C_ContoBanca_C
        rrcd4.Fields.Item("idContatto").Value = C_contatto
        rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)

        rrcd4.Fields.Item("importodepositi").Value = 0
        ' For currency 1001, the currency columns hold the net amount. For any other currency they
        ' hold the gross amount, while the euro columns hold the net amount either way.
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields.Item("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields.Item("importoprelievi").Value = NetTransferred.Text
        End If

        rrcd4.Fields.Item("eurodepositi").Value = 0
        rrcd4.Fields.Item("europrelievi").Value = NetTransferred.Text

        ' These four checks keep each amount pair non-negative by moving a negative value to the
        ' opposite column as a positive one. For example, a withdrawal of -50 becomes a deposit of
        ' 50 and a withdrawal of 0. The check on deposits runs before the check on withdrawals, so
        ' a value moved into deposits is not moved back.
        If rrcd4.Fields.Item("importodepositi").Value < 0 Then
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
            rrcd4.Fields.Item("importodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
            rrcd4.Fields.Item("importoprelievi").Value = 0
        End If
        If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
            rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
            rrcd4.Fields.Item("eurodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("europrelievi").Value < 0 Then
            rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
            rrcd4.Fields.Item("europrelievi").Value = 0
        End If


        rrcd4.Fields.Item("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields.Item("Definito").Value = True
        rrcd4.Fields.Item("idsede").Value = SedeTrans
        rrcd4.Fields.Item("numerotransazione").Value = NumTrans
        rrcd4.Fields.Item("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields.Item("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields.Item("IdSedeAmm").Value = C_SedeAmm

        ' Failures while setting DValuta and AValuta, or while copying the euro columns, are
        ' ignored here instead of rolling back. The handler is restored immediately after this
        ' block.
        On Error Resume Next
        rrcd4.Fields.Item("DValuta").Value = 0
        rrcd4.Fields.Item("AValuta").Value = 0
        ' For currency 1001 the currency columns are overwritten with the euro columns, so both
        ' pairs match exactly after the sign swap.
        If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
        End If

        rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
        rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
        On Error GoTo Errore

        ' The report amounts multiply the currency columns by F_TassoRendiconto for the row's
        ' currency, report date and project, and TassoCambio stores its inverse. For example, 985
        ' at a rate of 2 gives 1970 and a TassoCambio of 0.5. The same lookup is repeated three
        ' times per row, so all three values must stay on the same arguments.
        rrcd4.Fields.Item("Darerendiconto").Value = rrcd4.Fields.Item("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("AvereRendiconto").Value = rrcd4.Fields.Item("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields.Item("idprogettorendiconto").Value))

        rrcd4.Fields.Item("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)

        rrcd4.Update()
        'FINE PRIMA RIGA

        rrcd4.AddNew()

        ' Second row: the deposit of what actually arrived, booked to the PD_ContoPrestitiPr
        ' account with no contact.
        rrcd4.Fields.Item("idprogetto").Value = 10000001
        rrcd4.Fields.Item("dataTransazione").Value = Me.IdDataBilancio.Text
        rrcd4.Fields.Item("dataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataReport").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("Description").Value = Me.Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields.Item("Description").Value = Me.Description.Text
        rrcd4.Fields.Item("Ref_Nr").Value = ""
        rrcd4.Fields.Item("idconto").Value = I_PD_Variabili.PD_ContoPrestitiPr
        'Idprogetto e Descrizione sono set up fissi
        rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
        rrcd4.Fields.Item("idContatto").Value = 0

        rrcd4.Fields.Item("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields.Item("Definito").Value = True
        ' Outside currency 1001 the currency deposit is the received box as typed, while the euro
        ' deposit is always net minus charge. In the example, 25610 in currency and 985 in euro.
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = received.Text
        Else
            rrcd4.Fields.Item("importodepositi").Value = C_Transferred - C_bank
        End If
        rrcd4.Fields.Item("importoprelievi").Value = 0
        rrcd4.Fields.Item("eurodepositi").Value = C_Transferred - C_bank
        rrcd4.Fields.Item("europrelievi").Value = 0

        If rrcd4.Fields.Item("importodepositi").Value < 0 Then
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
            rrcd4.Fields.Item("importodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
            rrcd4.Fields.Item("importoprelievi").Value = 0
        End If
        If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
            rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
            rrcd4.Fields.Item("eurodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("europrelievi").Value < 0 Then
            rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
            rrcd4.Fields.Item("europrelievi").Value = 0

        End If
        rrcd4.Fields.Item("idsede").Value = SedeTrans
        rrcd4.Fields.Item("numerotransazione").Value = NumTrans
        rrcd4.Fields.Item("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields.Item("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields.Item("IdSedeAmm").Value = C_SedeAmm

        On Error Resume Next
        rrcd4.Fields.Item("DValuta").Value = 0
        rrcd4.Fields.Item("AValuta").Value = 0
        If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
        End If

        rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
        rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
        On Error GoTo Errore

        rrcd4.Fields.Item("Darerendiconto").Value = rrcd4.Fields.Item("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("AvereRendiconto").Value = rrcd4.Fields.Item("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields.Item("idprogettorendiconto").Value))

        rrcd4.Fields.Item("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Update()

        ' Third row, written only when a bank charge was typed. In the example it deposits 15, so
        ' the bank's withdrawal of 1000 equals the 985 + 15 deposited.
        If IsNt(Bankcharges.Text) = False Then
            rrcd4.AddNew()

            ' Unlike the other rows, the project here comes from the charge account itself, and
            ' the description is fixed text rather than the Description box.
            rrcd4.Fields.Item("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
            rrcd4.Fields.Item("dataTransazione").Value = Me.IdDataBilancio.Text
            rrcd4.Fields.Item("dataFattura").Value = Me.Iddate.Text
            rrcd4.Fields.Item("DataReport").Value = Me.Iddate.Text
            rrcd4.Fields.Item("DataFattura").Value = Me.Iddate.Text
            rrcd4.Fields.Item("idContatto").Value = 0

            rrcd4.Fields.Item("Description").Value = "Bank service charge for Transfers "


            rrcd4.Fields.Item("Ref_Nr").Value = ""
            rrcd4.Fields.Item("idconto").Value = C_ContoSpese_C
            rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)

            rrcd4.Fields.Item("IdValuta").Value = C_Valuta_2_C

            ' IdProgettoAdmin is set on this row only.
            rrcd4.Fields.Item("IdProgettoAdmin").Value = 0
            rrcd4.Fields.Item("Definito").Value = True
            ' This row has no sign swap, so a negative charge stays as a negative deposit.
            If C_Valuta_2_C <> 1001 Then
                rrcd4.Fields.Item("importodepositi").Value = Bankcharges.Text
            Else
                rrcd4.Fields.Item("importodepositi").Value = C_bank
            End If
            rrcd4.Fields.Item("importoprelievi").Value = 0
            rrcd4.Fields.Item("eurodepositi").Value = C_bank
            rrcd4.Fields.Item("europrelievi").Value = 0

            rrcd4.Fields.Item("idsede").Value = SedeTrans
            rrcd4.Fields.Item("numerotransazione").Value = NumTrans
            rrcd4.Fields.Item("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            rrcd4.Fields.Item("IdSedeCompetenza").Value = C_SedeC
            rrcd4.Fields.Item("IdSedeAmm").Value = C_SedeAmm

            On Error Resume Next
            rrcd4.Fields.Item("DValuta").Value = 0
            rrcd4.Fields.Item("AValuta").Value = 0
            If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
                rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
            End If

            rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
            rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
            On Error GoTo Errore

            rrcd4.Fields.Item("Darerendiconto").Value = rrcd4.Fields.Item("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
            rrcd4.Fields.Item("AvereRendiconto").Value = rrcd4.Fields.Item("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
            rrcd4.Fields.Item("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields.Item("idprogettorendiconto").Value))

            rrcd4.Fields.Item("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
            rrcd4.Update()
        End If

        ' Fourth row: a withdrawal of gross (or net for currency 1001) from the account returned
        ' by F_ContoInvii. It is built exactly like the bank row except for the account and the
        ' contact.
        rrcd4.AddNew()

        rrcd4.Fields.Item("idprogetto").Value = 10000001
        rrcd4.Fields.Item("dataTransazione").Value = Me.IdDataBilancio.Text
        rrcd4.Fields.Item("dataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataReport").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("idContatto").Value = 0

        rrcd4.Fields.Item("Description").Value = Me.Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields.Item("Description").Value = Me.Description.Text

        rrcd4.Fields.Item("Ref_Nr").Value = ""
        rrcd4.Fields.Item("idconto").Value = F_ContoInvii()
        rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)


        rrcd4.Fields.Item("importodepositi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields.Item("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields.Item("importoprelievi").Value = NetTransferred.Text
        End If

        rrcd4.Fields.Item("eurodepositi").Value = 0
        rrcd4.Fields.Item("europrelievi").Value = NetTransferred.Text

        If rrcd4.Fields.Item("importodepositi").Value < 0 Then
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
            rrcd4.Fields.Item("importodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
            rrcd4.Fields.Item("importoprelievi").Value = 0
        End If
        If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
            rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
            rrcd4.Fields.Item("eurodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("europrelievi").Value < 0 Then
            rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
            rrcd4.Fields.Item("europrelievi").Value = 0

        End If
        rrcd4.Fields.Item("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields.Item("Definito").Value = True

        rrcd4.Fields.Item("idsede").Value = SedeTrans
        rrcd4.Fields.Item("numerotransazione").Value = NumTrans
        rrcd4.Fields.Item("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields.Item("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields.Item("IdSedeAmm").Value = C_SedeAmm

        On Error Resume Next
        rrcd4.Fields.Item("DValuta").Value = 0
        rrcd4.Fields.Item("AValuta").Value = 0
        If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
        End If

        rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
        rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
        On Error GoTo Errore

        rrcd4.Fields.Item("Darerendiconto").Value = rrcd4.Fields.Item("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("AvereRendiconto").Value = rrcd4.Fields.Item("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields.Item("idprogettorendiconto").Value))

        rrcd4.Fields.Item("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Update()

        ' Fifth row: the matching deposit on the F_ContoTransfers account, with the same amounts
        ' as the fourth row, so this pair nets to zero on its own.
        rrcd4.AddNew()

        rrcd4.Fields.Item("idprogetto").Value = 10000001
        rrcd4.Fields.Item("dataTransazione").Value = Me.IdDataBilancio.Text
        rrcd4.Fields.Item("DataReport").Value = Me.Iddate.Text
        rrcd4.Fields.Item("DataFattura").Value = Me.Iddate.Text
        rrcd4.Fields.Item("idContatto").Value = 0

        rrcd4.Fields.Item("Description").Value = Me.Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields.Item("Description").Value = Me.Description.Text

        rrcd4.Fields.Item("Ref_Nr").Value = ""
        rrcd4.Fields.Item("idconto").Value = F_ContoTransfers()
        rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)

        rrcd4.Fields.Item("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields.Item("Definito").Value = True
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = grossbirr.Text
        Else
            rrcd4.Fields.Item("importodepositi").Value = NetTransferred.Text
        End If
        rrcd4.Fields.Item("importoprelievi").Value = 0
        rrcd4.Fields.Item("eurodepositi").Value = NetTransferred.Text
        rrcd4.Fields.Item("europrelievi").Value = 0

        If rrcd4.Fields.Item("importodepositi").Value < 0 Then
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
            rrcd4.Fields.Item("importodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
            rrcd4.Fields.Item("importoprelievi").Value = 0
        End If
        If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
            rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
            rrcd4.Fields.Item("eurodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("europrelievi").Value < 0 Then
            rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
            rrcd4.Fields.Item("europrelievi").Value = 0
        End If
        rrcd4.Fields.Item("idsede").Value = SedeTrans
        rrcd4.Fields.Item("numerotransazione").Value = NumTrans
        rrcd4.Fields.Item("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields.Item("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields.Item("IdSedeAmm").Value = C_SedeAmm

        On Error Resume Next
        rrcd4.Fields.Item("DValuta").Value = 0
        rrcd4.Fields.Item("AValuta").Value = 0
        If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
        End If

        rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
        rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
        On Error GoTo Errore

        rrcd4.Fields.Item("Darerendiconto").Value = rrcd4.Fields.Item("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("AvereRendiconto").Value = rrcd4.Fields.Item("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Fields.Item("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields.Item("idprogettorendiconto").Value))

        rrcd4.Fields.Item("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields.Item("IdValuta").Value), rrcd4.Fields.Item("DataReport").Value, rrcd4.Fields.Item("idprogettorendiconto").Value)
        rrcd4.Update()

        ' The recordset is closed before the commit, so nothing is pending on it when the
        ' transaction ends.
        rrcd4.Close()
        cn.CommitTrans()
        ' Once committed, later failures are ignored. The saved rows stay, and Errore is not
        ' reached with no transaction open to roll back.
        On Error Resume Next

        Me.Numerotransazione.Text = NumTrans
        ' The number and site used for the rows are passed on here, and the message reports the
        ' same number.
        P_AggiornaLoco(NumTrans, SedeTrans)
        MsgBox(S_InfoRcdNr & NumTrans)

' This is reached by falling through from the commit and runs only after a successful save.
AggiornaCollegate:
        Close_rrcd()
        With rrcd3
            sql = "select * from partitadoppiaCollegate"
            ' The lookup uses the number box, which was set from NumTrans just above, together
            ' with the same site as the rows.
            sql = sql & vbCrLf & (" where numerotransazione = " & Numerotransazione.Text)
            sql = sql & vbCrLf & (" and  idsede = " & SedeTrans)

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' With no existing row, one is created and tagged with the form name, cut to 100
            ' characters, and the site. An existing row keeps its form and site.
            If .EOF = True Then
                .AddNew()
                .Fields.Item("Form").Value = Microsoft.VisualBasic.Left(Me.Name, 100)
                .Fields.Item("idsede").Value = SedeTrans
            End If

            ' All four link numbers are zeroed on every save, so any link held in
            ' NumeroTransazione1 to 3 is cleared. Only numerotransazione is refilled.
            .Fields.Item("numerotransazione").Value = 0
            .Fields.Item("NumeroTransazione1").Value = 0
            .Fields.Item("NumeroTransazione2").Value = 0
            .Fields.Item("NumeroTransazione3").Value = 0

            If IsNt(Numerotransazione.Text) = False Then
                .Fields.Item("numerotransazione").Value = Numerotransazione.Text
            End If
            .Update()

            .Close()
        End With

        '''''''''''''''''''''' Azzero i nulli
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        ' These updates, like the one just before them, cover every row of partitadoppia, not just
        ' this transaction. They run under On Error Resume Next, so a failure here goes
        ' unreported.
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")
        Exit Sub
        Resume AggiornaCollegate
Errore:
        ' The error number and text are saved first because the cleanup calls below can reset Err
        ' before it is raised again.
        Dim ErrNumero As Integer = Err.Number
        Dim ErrTesto As String = Err.Description
        ' The recordset is only touched if it is open. A pending AddNew is cancelled before
        ' closing so the close does not fail on an unfinished row.
        If rrcd4.State <> 0 Then
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' Rolling back also undoes the delete of the old rows, so an edited transaction keeps its
        ' previous entries.
        cn.RollbackTrans()
        ' The original error is raised again with its own number and text, so the caller sees the
        ' real cause.
        Err.Raise(ErrNumero, , ErrTesto)
    End Sub
End Class
