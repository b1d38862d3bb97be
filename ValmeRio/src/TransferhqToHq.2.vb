' Records a money transfer entered on the form as a group of double-entry rows in the
' partitadoppia table, all sharing one transaction number and site. AggLgg_Trasf_HqToHq first
' validates the amount fields, derives the exchange rate and the bank charge from the gross, net
' and received amounts, and checks the dates. It then either deletes the rows of the transaction
' being edited or takes a new number. The rows are appended through the form's rrcd4 recordset,
' P_AggiornaLoco is called, the partitadoppiaCollegate link row for the number is written through
' rrcd3, and null amounts in partitadoppia are set to zero. The routine reads shared form state
' (N_transizione, Sede_Passaggio, the C_ account, project and currency values) that must be filled
' before it runs.
Imports ADODB

Partial Friend Class TransferhqToHq
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes up to five rows. The bank account and F_ContoInvii each get a withdrawal of the net
    ''' amount, and F_ContoTransfersDaLoco and F_ContoTransfers each get a deposit. A bank-charge
    ''' row is added only when Bankcharges is filled. In the eurodepositi/europrelievi columns both
    ''' sides come to twice the net amount: with net 100 and received worth 98, the withdrawals are
    ''' 100+100, and the deposits are 98+2+100.
    ''' </summary>
    Private Sub AggLgg_Trasf_HqToHq()
        If IsNumeric(ExchangeRate.Text) = False Then
            Exit Sub
        End If
        ' Only a reporting project above 10000001 overrides C_SedeC with that project's site.
        ' Otherwise C_SedeC keeps its current value for the IdSedeCompetenza field.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)

        If IsNt(NetTransferred.Text) = True Then
            Exit Sub
        End If
        ' A zero net amount is rejected here because it is the divisor of the exchange rate on the
        ' next line.
        If IsNumeric(grossbirr.Text) = False OrElse IsNumeric(NetTransferred.Text) = False OrElse IsNumeric(received.Text) = False OrElse CDbl(NetTransferred.Text) = 0 Then
            Exit Sub
        End If
        ' Worked example: gross 5500 and net 100 give a rate of 55. Received 5390 then gives
        ' C_received 5390/55 = 98. C_bank is 100 - 98 = 2.
        ExchangeRate.Text = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
        C_received = received.Text / ExchangeRate.Text
        C_received = Math.Round(C_received, 2)
        ' C_Transferred and C_received are held as values formatted to two decimals. Their
        ' difference is the bank charge in the net amount's unit.
        C_Transferred = FormatNumber(NetTransferred.Text, 2)
        C_received = FormatNumber(C_received, 2)
        C_bank = FormatNumber(C_Transferred - C_received, 2)
        ' With no bank charge entered, the whole net amount counts as received. C_bank is zero and
        ' the charge row further down is skipped.
        If IsNt(Bankcharges.Text) = True Then
            C_received = C_Transferred
            C_bank = 0
        End If
        ValoreBanca = C_bank
        ' The date check runs before anything is deleted or written, so a rejected date leaves the
        ' ledger unchanged.
        If ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If
        Dim TrnR As Double
        Dim Is1 As Double
        'aggiornamento tabella partitaDoppia
        If Not IsNt(N_transizione) Then
            TrnR = N_transizione
            Is1 = Sede_Passaggio
            sql = "delete from partitadoppia "
            sql = sql & vbCrLf & " where numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " and  idsede = " & Sede_Passaggio
            EseguiSqlComm(sql)
        Else
            ' TrnR is 0 at this point. It is handed to AggiornaProgressivoPrimaNota before being
            ' shown, and it is used as the numerotransazione of every row written below.
            AggiornaProgressivoPrimaNota(TrnR)
            Numerotransazione.Text = TrnR
            ' New entries are stored under the global site, edited ones under their original site.
            ' Is1 is also used for the link record at the end.
            Is1 = Id_SedeGlobale
        End If

        ' The recordset is opened only to append the new ledger rows, with a pessimistic lock
        ' while they are added. A failing row, rate lookup or link record jumps to Errore.
        On Error GoTo Errore
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' First row: the withdrawal from the bank account C_ContoBanca_C.
        rrcd4.AddNew()
        'sezione Prelievo contanti dalla cassa ////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Description.Text

        If Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        ' IdGruppo is derived from the account through Conto_Collegato. This is done for each row
        ' after its idconto is set.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("importodepositi").Value = 0

        ' When IdValuta is 1001, the local amount column takes the net amount. For any other
        ' currency it takes the gross amount.
        If C_Valuta_2_C <> 1001 Then rrcd4.Fields("importoprelievi").Value = grossbirr.Text Else rrcd4.Fields("importoprelievi").Value = NetTransferred.Text

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text

        ' These four checks keep each column pair non-negative by moving a negative value to the
        ' opposite side as a positive one. For example, importoprelievi -50 becomes
        ' importodepositi 50 and importoprelievi 0.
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

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Is1
        rrcd4.Fields("numerotransazione").Value = TrnR
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

        ' Errors in this block are ignored instead of jumping to Errore, so a failing assignment
        ' here does not stop the row from being saved.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For IdValuta 1001, the local columns are overwritten with the euro columns, so both
        ' pairs hold the same amounts.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by 0 leaves DValuta and AValuta at zero for any numeric amount.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo Errore

        ' The reporting amounts are the local amounts times F_TassoRendiconto for the row's
        ' currency, report date and reporting project. TassoCambio stores the reciprocal of that
        ' rate.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' Each Update commits its row on its own. If a later row fails, the rows already updated
        ' stay in partitadoppia; Errore only cancels the row in progress.
        rrcd4.Update()


        '#############################################################################################################################################################################################################################################################################################
        '#############################################################################################################################################################################################################################################################################################
        '#############################################################################################################################################################################################################################################################################################

        'sezione riempimento Cassa di arrivo////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        rrcd4.AddNew()


        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Description.Text

        If Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("Ref_Nr").Value = ""
        ' Second row: the received amount is deposited into the account returned by
        ' F_ContoTransfersDaLoco.
        rrcd4.Fields("idconto").Value = F_ContoTransfersDaLoco()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True

        ' The euro-side deposit is C_Transferred - C_bank. This equals C_received (98 in the
        ' example) when a charge was entered, and the full net amount when it was not.
        If C_Valuta_2_C <> 1001 Then rrcd4.Fields("importodepositi").Value = received.Text Else rrcd4.Fields("importodepositi").Value = C_Transferred - C_bank

        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = C_Transferred - C_bank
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
        rrcd4.Fields("idsede").Value = Is1
        rrcd4.Fields("numerotransazione").Value = TrnR
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo Errore

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()

        'sezione riempimento Cassa Bank charges///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        If IsNt(Bankcharges.Text) = False Then
            rrcd4.AddNew()

            ' The charge row takes its project from the charge account through Progetto_Collegato
            ' rather than 10000001, and it also records C_Contatto as IdProgettoAdmin.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C) 'progetto speciale spese bancarie
            rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text

            rrcd4.Fields("Description").Value = "Bank service charge for Transfers "

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_ContoSpese_C
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


            rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
            rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
            rrcd4.Fields("Definito").Value = True

            ' The local charge comes straight from the Bankcharges text unless IdValuta is 1001,
            ' in which case it is the derived C_bank.
            If C_Valuta_2_C <> 1001 Then rrcd4.Fields("importodepositi").Value = Bankcharges.Text Else rrcd4.Fields("importodepositi").Value = C_bank

            rrcd4.Fields("importoprelievi").Value = 0

            rrcd4.Fields("eurodepositi").Value = C_bank
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("idsede").Value = Is1
            rrcd4.Fields("numerotransazione").Value = TrnR
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then

                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            On Error GoTo Errore

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Update()

        End If


        'sezione riempimento Cassa Invii emessi////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        rrcd4.AddNew()


        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Description.Text

        If Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("importodepositi").Value = 0

        If C_Valuta_2_C <> 1001 Then rrcd4.Fields("importoprelievi").Value = grossbirr.Text Else rrcd4.Fields("importoprelievi").Value = NetTransferred.Text

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text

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

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Is1
        rrcd4.Fields("numerotransazione").Value = TrnR
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo Errore

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
        '#############################################################################################################################################################################################################################################################################################
        '#############################################################################################################################################################################################################################################################################################
        '#############################################################################################################################################################################################################################################################################################

        'sezione riempimento Cassa  di arrivo Transfer////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        rrcd4.AddNew()


        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = Description.Text

        If Check3.CheckState = 1 Then rrcd4.Fields("Description").Value = Description.Text

        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True

        If C_Valuta_2_C <> 1001 Then rrcd4.Fields("importodepositi").Value = grossbirr.Text Else rrcd4.Fields("importodepositi").Value = NetTransferred.Text

        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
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
        rrcd4.Fields("idsede").Value = Is1
        rrcd4.Fields("numerotransazione").Value = TrnR
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo Errore

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()

        ' The recordset is closed before P_AggiornaLoco runs and before the link record is
        ' written.
        rrcd4.Close()

        Numerotransazione.Text = TrnR

        ' P_AggiornaLoco always receives the global site, even when an existing entry was
        ' rewritten under Sede_Passaggio.
        P_AggiornaLoco(TrnR, Id_SedeGlobale)

        MsgBox(S_InfoRcdNr() & TrnR)

' From here the link record in partitadoppiaCollegate is written for the number and site. This is
' reached only after all ledger rows were saved.
L0:
        'aggiornamento tabella trn di girocontoCollegate
        Close_rrcd()
        ' The query is parameterised with the transaction number taken from the text box and the
        ' site Is1, both passed as doubles.
        Dim cmdCollegate As New ADODB.Command
        With rrcd3
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = ?"
            sql = sql & vbCrLf & " and  idsede = ?"
            cmdCollegate.ActiveConnection = cn
            cmdCollegate.CommandText = sql
            cmdCollegate.Parameters.Append(cmdCollegate.CreateParameter("numerotransazione", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , Numerotransazione.Text))
            cmdCollegate.Parameters.Append(cmdCollegate.CreateParameter("idsede", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , Is1))
            .Open(cmdCollegate, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no link row exists yet, one is added with the form name cut to 100 characters
            ' and the site.
            If .EOF Then
                .AddNew()
                .Fields("Form").Value = Microsoft.VisualBasic.Left(Name, 100)
                .Fields("idsede").Value = Is1

            End If
            ' All four number fields are reset to 0 before numerotransazione is set again from the
            ' text box. Any previously linked numbers are cleared.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If IsNt(Numerotransazione.Text) = False Then
                .Fields("numerotransazione").Value = Numerotransazione.Text
            End If
            .Update()
            .Close()
        End With
        ' These updates run over the whole partitadoppia table, not only this transaction. Every
        ' null amount in the four columns becomes 0.
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")
        Exit Sub
        Resume L0
Errore:
        ' The error is shown instead of the record number. The row being added is dropped and the
        ' recordset closed, so the next save can open it again.
        MsgBox(Err.Description)
        ' A State of 0 means the recordset is already closed, as it is when the failure happens in
        ' the link-record part. An EditMode other than 0 means an added row is still pending and
        ' must be cancelled before closing.
        If rrcd4.State <> 0 Then
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
    End Sub


End Class
