' Posts a bank transfer from one headquarters to another as a set of double-entry rows in
' partitadoppia. The method first works out the rate, the received amount and the bank charge from
' the form's boxes. Then, inside one transaction on cn, it either deletes the rows being edited or
' takes a new number. It adds four rows, or five when bank charges are entered, all under one
' transaction number and sede, with signs normalised and report-currency values taken from
' F_TassoRendiconto. After the commit it calls P_AggiornaLoco, writes the partitadoppiaCollegate
' link row and turns null amounts into 0.
Partial Class TransfersLoanHq
    Inherits System.Windows.Forms.Form
#Region " c/c Bank exc rate from HQ to HQ "

    Private Sub AggLgg_Trasf_HqToHq()
        ' A non-numeric ExchangeRate ends the save silently, with no message and no rows written.
        ' The box is tested before it is recomputed below, so it is the value already on screen
        ' that must be numeric.
        If IsNumeric(ExchangeRate.Text) = False Then Exit Sub

        ' Both sides of And are evaluated. C_SedeC is recomputed from Sede_progetto only for a
        ' project above 10000001; otherwise it keeps the value it already had, and every row's
        ' IdSedeCompetenza uses that value.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
        End If

        ' Without a net amount nothing is computed or written, and the division on the next line
        ' never runs with that box.
        If IsNt(NetTransferred.Text) Then Exit Sub

        ' The rate is gross over net, to 6 decimals. With grossbirr 1000 and NetTransferred 400
        ' the rate is 2.5; received 950 then gives C_received 950 / 2.5 = 380 and C_bank 400 − 380
        ' = 20.
        ExchangeRate.Text = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
        C_received = received.Text / ExchangeRate.Text
        C_received = Math.Round(C_received, 2)
        C_Transferred = FormatNumber(NetTransferred.Text, 2)
        C_received = FormatNumber(C_received, 2)
        ' C_bank is the part of the net amount that did not arrive. The euro columns below rely on
        ' (transferred − bank) + bank adding back up to the transferred amount.
        C_bank = FormatNumber(C_Transferred - C_received, 2)
        ' When IsNt reports Bankcharges, the difference is dropped: received equals transferred,
        ' C_bank is 0 and no charges row is written later, so the receiving row alone balances the
        ' bank row.
        If IsNt(Bankcharges.Text) Then
            C_received = C_Transferred
            C_bank = 0
        End If
        ' ValoreBanca receives the charge even when the save then stops on the date check below.
        ValoreBanca = C_bank

        Dim numerotransizione As Double
        Dim SedecshLoco As Double
        Dim InTrans As Boolean


        ' This runs before the transaction and before any error handler, so a refused date leaves
        ' the database untouched. A text that CDate cannot parse raises straight to the caller
        ' instead of reaching Errore.
        If ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            IdDataBilancio.Focus()
            Exit Sub
        End If

        ' When editing, the old rows are deleted and rewritten under the same number and sede. For
        ' a new entry numerotransizione starts at 0, and whatever AggiornaProgressivoPrimaNota
        ' leaves in it becomes the number of every row written below. Until the commit below, a
        ' failure rolls back the delete and the rows already written.
        On Error GoTo Errore
        cn.BeginTrans()
        ' InTrans tells Errore whether there is still something to roll back; it returns to False
        ' right after the commit.
        InTrans = True
        If IsNt(N_transizione) = False Then
            numerotransizione = N_transizione
            SedecshLoco = Sede_Passaggio
            'Transizione usata per questa maschera
            sql = "delete from partitadoppia "
            sql = sql & vbCrLf & " where numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " and  idsede = " & Sede_Passaggio
            EseguiSqlComm(sql)
        Else
            AggiornaProgressivoPrimaNota(numerotransizione)
            Numerotransazione.Text = numerotransizione
            SedecshLoco = Id_SedeGlobale
        End If
        ' This query only supplies an updatable keyset recordset on partitadoppia for AddNew; rows
        ' it might return are never read. A failing row, rate lookup or link row jumps to Errore.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The same recordset stays open for every row below and is closed only just before the
        ' commit or in Errore.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'Aggiorno Prima Nota
        rrcd4.AddNew()

        ' Every row except the charges row carries project 10000001; the charges row takes its
        ' project from Progetto_Collegato.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoBanca_C
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("importodepositi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = NetTransferred.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text

        ' The four checks move a negative amount into the opposite column as a positive one, so no
        ' column is left negative. For example, importoprelievi −50 becomes importodepositi 50
        ' with importoprelievi 0. Deposits are checked before withdrawals, and local columns
        ' before euro ones.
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

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = SedecshLoco
        rrcd4.Fields("numerotransazione").Value = numerotransizione
        rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        ' From here to the next On Error GoTo, a failing assignment is skipped instead of
        ' aborting, and that includes the currency-1001 copy. Errors in this stretch neither reach
        ' Errore nor roll anything back.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the local columns are overwritten with the euro ones after the sign
        ' checks, so both pairs carry the same figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo Errore
        ' Report-currency amounts are the local amount times the rate F_TassoRendiconto gives for
        ' the row's currency, report date and project. TassoCambio stores the reciprocal of that
        ' same rate. For example, a local 1000 at rate 0.4 gives Darerendiconto 400 and
        ' TassoCambio 2.5.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' IsoValuta comes from the project's report currency, not from the row's IdValuta.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 /
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' The row is written inside the open transaction. A failure here jumps to Errore, which
        ' cancels the pending row and rolls back everything written so far.
        rrcd4.Update()
        '--------------------------------------------------------------------------------------------------------------
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInviiTraloco()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importodepositi").Value = received.Text
        Else
            rrcd4.Fields("importodepositi").Value = C_Transferred - C_bank
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = C_Transferred - C_bank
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
        rrcd4.Fields("idsede").Value = SedecshLoco
        rrcd4.Fields("numerotransazione").Value = numerotransizione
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 /
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()

        '----------------------------------------------------------------------------------
        If Not IsNt(Bankcharges.Text) Then
            rrcd4.AddNew()

            ' Only this row takes its project from the charges account and sets IdProgettoAdmin to
            ' C_Contatto. Its description is fixed text rather than the Description box.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
            rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Description").Value = "Bank service charge for Transfers "
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_ContoSpese_C
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
            rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto
            rrcd4.Fields("Definito").Value = True
            If C_Valuta_2_C <> 1001 Then
                rrcd4.Fields("importodepositi").Value = Bankcharges.Text
            Else
                rrcd4.Fields("importodepositi").Value = C_bank
            End If
            ' This row has no sign checks, so a negative charge is stored as a negative deposit.
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = C_bank
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("idsede").Value = SedecshLoco
            rrcd4.Fields("numerotransazione").Value = numerotransizione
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
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value *
            F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
            rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value *
            F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
            rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 /
            F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
            rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Update()

        End If
        '----------------------------------------------------------------------------------
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("importodepositi").Value = 0
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = NetTransferred.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0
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

        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = SedecshLoco
        rrcd4.Fields("numerotransazione").Value = numerotransizione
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 /
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
        '----------------------------------------------------------------------------

        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = IdDataBilancio.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = Description.Text
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = C_Valuta_2_C
        rrcd4.Fields("Definito").Value = True
        If C_Valuta_2_C <> 1001 Then
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = NetTransferred.Text
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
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
        rrcd4.Fields("idsede").Value = SedecshLoco
        rrcd4.Fields("numerotransazione").Value = numerotransizione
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value *
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)


        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 /
        F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value),
        rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()

        ' The recordset is closed before the commit. The delete of the old rows and every row
        ' written become permanent together at the commit.
        rrcd4.Close()
        cn.CommitTrans()
        InTrans = False

        ' The box is set again so the link row below reads the final number; on an edit it shows
        ' N_transizione.
        Numerotransazione.Text = numerotransizione

        ' This runs after the commit with Id_SedeGlobale, which on an edit need not be the
        ' Sede_Passaggio the rows were written under.
        P_AggiornaLoco(numerotransizione, Id_SedeGlobale)

        MsgBox(S_InfoRcdNr & numerotransizione)

L0:
        ' From here on InTrans is False. A failure in the link row or in the null updates only
        ' shows its message in Errore, and the journal rows stay saved.
        Close_rrcd()
        With rrcd3
            ' The link row already stored for this number and sede is reused. When there is none,
            ' a new row is added that records this form's name, cut to 100 characters, and the
            ' sede.
            sql = "select * from partitadoppiaCollegate"
            ' Val turns an empty or non-numeric box into 0, so the query still runs and simply
            ' finds no row.
            sql = sql & vbCrLf & " where numerotransazione = " & Val(Numerotransazione.Text)
            sql = sql & vbCrLf & " and  idsede = " & SedecshLoco
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("Form").Value = Strings.Left(Me.Name, 100)
                .Fields("idsede").Value = SedecshLoco
            End If
            ' All four number fields are reset on every save. Only numerotransazione is then
            ' filled from the box, so the other three always end as 0, even on a reused row.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If Not IsNt(Numerotransazione.Text) Then
                .Fields("numerotransazione").Value = Numerotransazione.Text
            End If
            .Update()
            .Close()
        End With
        ' These updates cover the whole partitadoppia table, not just this transaction, and run
        ' outside any transaction. Each statement turns null amounts into 0 in one column.
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")
        Exit Sub
        Resume L0
Errore:
        ' The error is shown instead of the record number. The row being added is dropped and the
        ' recordset closed, so the next save can open it again. Before the commit the old rows
        ' come back and the error goes to Command1_Click, which stops the save there.
        Dim ErrNumero As Integer = Err.Number
        Dim ErrTesto As String = Err.Description
        ' In ADO a State of 0 is a closed recordset and an EditMode of 0 is no pending edit.
        ' Otherwise the half-filled row is cancelled before closing.
        If rrcd4.State <> 0 Then
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' If BeginTrans itself failed, or the error came after the commit, there is nothing to
        ' roll back. Only the message is shown and the sub returns normally to its caller.
        If Not InTrans Then MsgBox(ErrTesto) : Exit Sub
        cn.RollbackTrans()
        Err.Raise(ErrNumero, , ErrTesto)
    End Sub


#End Region

End Class
