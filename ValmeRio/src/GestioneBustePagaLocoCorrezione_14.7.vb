' Builds the ledger lines of one pay slip in the PartitaDoppia table from the values typed into
' this form. RegistraStipendi checks the transaction number, reads the contact, project and site,
' and clears the transaction's lines that have no contact. It then rewrites them in order: the
' net-pay line on the contact's account, then either the local contribution lines or the IRPEF
' line, then the deposit line that offsets them. All lines share the transaction number,
' Sede_Passaggio as idsede, the project and the reporting rate, and they are written through the
' shared recordset rrcd4, which is closed and reopened between stages, so the stages must keep
' this order. A last query moves any euro remainder onto the line with the largest eurodepositi,
' and ImportoTesto turns box text into a Double, with 0 for empty text.
Partial Friend Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the double-entry lines of one pay-slip transaction into PartitaDoppia: the net pay on
    ''' the contact's account, up to five local contribution lines or an IRPEF line, and the
    ''' balancing deposit. It then puts any euro remainder onto one line so the transaction sums to
    ''' zero.
    ''' </summary>
    Private Sub RegistraStipendi()
        ' Des is rebuilt for each contribution line and for the IRPEF line as "Oneri Locali", the
        ' contact name and the pay-slip date, before the 60-character cut.
        Dim Des As String

        Dim Emolumento_Lordo As Double
        Dim Altre_Competenze As Double
        ' Emolumento_Netto is the only amount placed on the net-pay line; it goes on the deposit
        ' or the withdrawal side according to Combo1.
        Dim Emolumento_Netto As Double

        Dim Altre_vP As Double
        Dim Rimb_Oneri As Double
        ' Irpef holds the IrpefLorda amount. When contributions are not personalised, it decides
        ' whether an IRPEF line is written or the existing one is deleted.
        Dim Irpef As Double

        Dim Imponibile As Double
        ' Deposito is a Decimal and is the single amount written on the deposit line, in the euro
        ' columns or the importo columns depending on the currency.
        Dim Deposito As Decimal

        Dim OneriValutaDep As Decimal

        ' ValutaCambio is a currency id, and F_ValutaIso turns it into the code that is stored in
        ' TxValuta here and written to IsoValuta on each line.
        Dim ValutaCambio As Double
        Dim TxValuta As String
        Dim TassoR As Double
        ' rrs is a second name for rrcd4 during the net-pay stage. rr keeps the idContatto field
        ' of that row so its value can be passed to the account lookup.
        Dim rrs As ADODB.Recordset
        Dim rr As ADODB.Field
        Dim CdConto8 As Double
        Dim CifreDecimali8 As Decimal
        ' rrIrpef and rrDeposito are assigned rrcd4 in turn, so the IRPEF and deposit stages also
        ' edit and save rows through that same shared recordset.
        Dim rrIrpef As ADODB.Recordset
        Dim RrCd As ADODB.Recordset
        Dim rrOneri As ADODB.Recordset
        Dim rrFornitori As ADODB.Recordset
        Dim rrDeposito As ADODB.Recordset
        ' NrControlli and NrOneri both hold Controlli - 1, the last ArrOneri index that the
        ' deposit-query loops visit.
        Dim NrControlli As Integer
        Dim NrOneri As Integer
        Dim rrIndiretti As ADODB.Recordset
        Dim rrCorrente As ADODB.Recordset
        ' NrTransazione holds the transaction number as a Long. The rows themselves receive
        ' NumeroTransazione.Text, so the text and the parsed value must agree.
        Dim NrTransazione As Long

        ' The reporting currency and its rate are taken once for the project and the report date,
        ' then applied to every line written below.
        ValutaCambio = ValutaIdeale.F_ValutaReport(Cd_Progetto)
        TxValuta = ValutaIdeale.F_ValutaIso(ValutaCambio)
        TassoR = Funzioni_Tassi_Di_cambio.F_TassoRendiconto(TxValuta, datareport, Cd_Progetto)

        DataInizio = databusta.Text
        ' TextValuta is the currency code passed to CambiUtilizza.Cambio for every importo-to-euro
        ' conversion below. Trimming removes any spaces around the combo text.
        TextValuta = Trim$(DataCombo4.Text)
        OneriValutaDep = 0

        ' Adding 0 converts the text box value to a number.
        Emolumento_Netto = EmolumentoNetto.Text + 0

        Altre_Competenze = 0
        Altre_vP = 0
        Rimb_Oneri = 0.0#
        Deposito = 0.0#
        ' Irpef goes through ImportoTesto, so an empty IrpefLorda box gives 0 instead of a
        ' conversion error.
        Irpef = ImportoTesto(IrpefLorda.Text)
        Imponibile = 0.0#

        ' Unlike the OneriOng boxes, which go through ImportoTesto, eurodepositi is converted
        ' directly. No On Error statement has run yet, so this box must hold a number here or the
        ' error leaves the sub.
        Deposito = eurodepositi.Text + 0
        ' When personalised, the OneriOng amounts are added to the deposit so that it offsets them
        ' on the contribution lines. For example, eurodepositi 900 with OneriOng0 = 50 and
        ' OneriOng1 = 30 gives a Deposito of 980.
        If C_Personalizza = True Then
            Deposito = Deposito + ImportoTesto(OneriOng0.Text)
            Deposito = Deposito + ImportoTesto(OneriOng1.Text)
            Deposito = Deposito + ImportoTesto(OneriOng2.Text)
            Deposito = Deposito + ImportoTesto(OneriOng3.Text)
            Deposito = Deposito + ImportoTesto(OneriOng4.Text)
        Else
            Deposito = Deposito
        End If

        ' A transaction number of -1 ends the sub without writing anything.
        If IsNothing.IsNt(NumeroTransazione.Text) Then

        Else
            If NumeroTransazione.Text = -1 Then

                Exit Sub

            End If

        End If

        ' A transaction number that is empty or does not parse as a Long also ends the sub without
        ' writing. The parsed value is the one placed in every SQL filter below.
        If Not Long.TryParse(NumeroTransazione.Text, NrTransazione) Then
            Exit Sub
        End If

        ' The contact row supplies collaboratore, which is used in the contribution and IRPEF
        ' descriptions, and the type id, which is copied into both TipoCollaboratore and
        ' TipoAnagrafica.
        TblInput = "select * from contatti where idcontatto = "
        TblInput = TblInput & C_Contatto
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The contact must exist. On an empty result MoveFirst raises an error, and since no On
        ' Error statement has run yet, that error leaves the sub before any ledger line is
        ' touched.
        rrcd0.MoveFirst()
        collaboratore = rrcd0.Fields("nomesocietà").Value
        TipoCollaboratore = rrcd0.Fields("Idtipoanagrafica").Value
        TipoAnagrafica = rrcd0.Fields("Idtipoanagrafica").Value
        rrcd0.Close()


        ' Project codes above 10000001 take their site from the project. Otherwise the project
        ' falls back to 10000001, and an empty site falls back to Sede_Passaggio.
        If Not IsNothing.IsNt(Cd_Progetto) And Cd_Progetto > 10000001 Then
            C_SedeCompetenza = Funzioni.Sede_progetto(Cd_Progetto)
        Else

            ' For example, a Cd_Progetto of 10000001 or of 0 lands here and ends as 10000001. Any
            ' site already in C_SedeCompetenza is kept.
            Cd_Progetto = 10000001
            If IsNothing.IsNt(C_SedeCompetenza) Then
                C_SedeCompetenza = Sede_Passaggio
            End If
        End If
        ' If the site is still empty after that, it is looked up from the final project code.
        If IsNothing.IsNt(C_SedeCompetenza) Then

            C_SedeCompetenza = Funzioni.Sede_progetto(Cd_Progetto)

        End If
        '---------------------------- scrittura dell'emolumento netto ------------------

        On Error Resume Next
        ' Every line of this transaction and site without a contact above 0 is removed first. This
        ' covers contributions, IRPEF and the deposit, so they are rebuilt from the current form
        ' values. The net-pay contact line is kept and updated in place.
        sql = "delete from PartitaDoppia "
        sql = sql & vbCrLf & " WHERE (NumeroTransazione = "
        sql = sql & NrTransazione
        sql = sql & vbCrLf & " and idsede = "
        ' The filter uses Sede_Passaggio, the same value each line below receives in idsede, so
        ' the delete and the later selects address the lines this sub writes.
        sql = sql & Sede_Passaggio
        sql = sql & vbCrLf & ") and NOT idcontatto >0"
        EseguiSqlComm(sql)
        '----------------------------    Ricerca stipendi  ------------------

        DataInizio = databusta.Text

        ' rrs is the same object as rrcd4, so rrcd4.Update() further down saves the net-pay row
        ' built through rrs.
        rrs = rrcd4
        sql = "Select * from PartitaDoppia"
        sql = sql & vbCrLf & " WHERE (NumeroTransazione = "
        sql = sql & NrTransazione
        sql = sql & vbCrLf & " and idsede = "
        sql = sql & Sede_Passaggio
        ' The contact condition is the complement of the delete above, so this query finds the
        ' net-pay row that the delete left in place.
        sql = sql & vbCrLf & ") and  idcontatto >0"
        ' The row with a contact above 0 is the net-pay line. When none exists, a new one is added
        ' with every amount and the Correzione flag set to zero.
        rrs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        'possibilità che non siano state inserite le spese e le le irpef
        If rrs.EOF Then

            rrs.AddNew()
            rrs.Fields("Correzione").Value = 0
            rrs.Fields("europrelievi").Value = 0
            rrs.Fields("eurodepositi").Value = 0
            rrs.Fields("importoprelievi").Value = 0
            rrs.Fields("importodepositi").Value = 0

        Else

            ' When rows exist, the first one is rewritten with the current form values.
            rrs.MoveFirst()

        End If

        rrs.Fields("IdSedeAmm").Value = C_SedeAmm
        rrs.Fields("IdSedeCompetenza").Value = C_SedeCompetenza

        ' Transaction and invoice dates both take the pay-slip date. datareport, the date used for
        ' every currency conversion, comes from its own box.
        rrs.Fields("dataTransazione").Value = databusta.Text
        rrs.Fields("dataFattura").Value = databusta.Text
        rrs.Fields("datareport").Value = datareport.Text

        ' Descriptions are limited to 60 characters. Text of up to 60 characters is kept whole,
        ' and anything longer is cut to its first 60.
        If Len(CampoDes.Text) < 61 Then
            rrs.Fields("Description").Value = CampoDes.Text
        Else
            rrs.Fields("Description").Value = Mid$(CampoDes.Text, 1, 60)
        End If
        rrs.Fields("Ref_nr").Value = Ref_nr.Text
        ' NrPr.Text is a String, so IsDBNull returns False and the NrPr field is written every
        ' time, empty text included.
        If Not IsDBNull(NrPr.Text) Then
            rrs.Fields("NrPr").Value = NrPr.Text

        End If
        ' The contact is written before the field is read back, so rr.Value below is C_Contatto.
        rrs.Fields("idContatto").Value = C_Contatto

        rr = rrs.Fields("idContatto")


        ' The net-pay line is booked on the account linked to the contact. Group and project are
        ' then derived from that account.
        C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(rr.Value)
        ' C_Conto is module state, so the account found here stays set after the sub returns.
        rrs.Fields("idconto").Value = C_Conto


        rrs.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrs.Fields("idconto").Value)
        rrs.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(rrs.Fields("idconto").Value)


        ' For the net-pay line, Credito puts the amount on the deposit side and any other choice
        ' puts it on the withdrawal side. A currency id above 1001 is entered in importo and
        ' converted with CambiUtilizza.Cambio at the report date. Otherwise the amount is written
        ' straight into both the euro and the importo columns.
        If C_valuta > 1001 Then
            ' The net-pay test is on Credito while the other lines test Debito. A Combo1 text that
            ' is neither puts the net pay and the deposit both on the withdrawal side and the
            ' contributions on the deposit side.
            If Combo1.Text = "Credito" Then

                ' rif 057R  era eseguito anche nel caso di importi settati ad zero
                rrs.Fields("importodepositi").Value = Emolumento_Netto
                rrs.Fields("importoprelievi").Value = 0
                rrs.Fields("europrelievi").Value = 0
                rrs.Fields("eurodepositi").Value = 0

            Else
                ' rif 057R  era eseguito anche nel caso di importi settati ad zero
                rrs.Fields("europrelievi").Value = 0
                rrs.Fields("eurodepositi").Value = 0
                rrs.Fields("importodepositi").Value = 0
                rrs.Fields("importoprelievi").Value = Emolumento_Netto

            End If
            ' Both euro columns are recomputed from their importo counterparts, so the side that
            ' was just zeroed is passed through the conversion too.
            rrs.Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, rrs.Fields("importoprelievi").Value, datareport.Text)
            rrs.Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, rrs.Fields("importodepositi").Value, datareport.Text)
        Else
            If Combo1.Text = "Credito" Then

                ' For example, Credito with a net pay of 1500 gives eurodepositi and
                ' importodepositi of 1500, with both withdrawal columns at 0.
                rrs.Fields("eurodepositi").Value = Emolumento_Netto
                rrs.Fields("europrelievi").Value = 0
                rrs.Fields("importoprelievi").Value = 0
                rrs.Fields("importodepositi").Value = Emolumento_Netto
            Else
                rrs.Fields("importodepositi").Value = 0
                rrs.Fields("importoprelievi").Value = Emolumento_Netto
                rrs.Fields("eurodepositi").Value = 0
                rrs.Fields("europrelievi").Value = Emolumento_Netto

            End If
        End If

        ' A negative amount is moved to the opposite column as a positive value. For example,
        ' europrelievi of -50 becomes eurodepositi of 50 with europrelievi set to 0. Each pair
        ' (euro and importo) is handled on its own.
        If rrs.Fields("europrelievi").Value < 0 Then
            rrs.Fields("eurodepositi").Value = rrs.Fields("europrelievi").Value * -1
            rrs.Fields("europrelievi").Value = 0
        End If
        If rrs.Fields("eurodepositi").Value < 0 Then
            rrs.Fields("europrelievi").Value = rrs.Fields("eurodepositi").Value * -1
            rrs.Fields("eurodepositi").Value = 0
        End If
        If rrs.Fields("importoprelievi").Value < 0 Then
            rrs.Fields("importodepositi").Value = rrs.Fields("importoprelievi").Value * -1
            rrs.Fields("importoprelievi").Value = 0
        End If
        If rrs.Fields("importodepositi").Value < 0 Then
            rrs.Fields("importoprelievi").Value = rrs.Fields("importodepositi").Value * -1
            rrs.Fields("importodepositi").Value = 0
        End If
        ' IdValuta records the form's currency, and the check below reads it back to find euro
        ' rows.
        rrs.Fields("IdValuta").Value = C_valuta
        rrs.Fields("idsede").Value = Sede_Passaggio
        ' Every line of the transaction carries the same transaction number, site, project and
        ' administrative site. The rebuild and rounding queries select the lines by these values.
        rrs.Fields("numerotransazione").Value = NumeroTransazione.Text
        rrs.Fields("idprogettorendiconto").Value = Cd_Progetto
        rrs.Fields("IdSedeAmm").Value = C_SedeAmm
        rrs.Fields("IdSedeCompetenza").Value = C_SedeCompetenza

        'rif 057r  sembra il punto dove si registra la seconda parte in valuta
        '------------------ cambi questa parte
        On Error Resume Next
        ' DValuta and AValuta are set to zero on the net-pay line.
        rrs.Fields("DValuta").Value = 0
        rrs.Fields("AValuta").Value = 0

        'rif 044 R
        If rrs.Fields("IdValuta").Value = 1001 Then
            rrs.Fields("importodepositi").Value = rrs.Fields("eurodepositi").Value
            rrs.Fields("importoprelievi").Value = rrs.Fields("europrelievi").Value
        End If
        '-------------

        rrs.Fields("DValuta").Value = 0
        rrs.Fields("AValuta").Value = 0

        ' Reporting amounts are the importo amounts times TassoR. TassoCambio stores the inverse
        ' rate. For example, TassoR 0.5 on an importo deposit of 200 gives Darerendiconto 100 and
        ' TassoCambio 2.
        rrs.Fields("Darerendiconto").Value = rrs.Fields("importodepositi").Value * TassoR

        rrs.Fields("AvereRendiconto").Value = rrs.Fields("importoprelievi").Value * TassoR

        ' IsoValuta stores the reporting currency code on each line, next to the rate in
        ' TassoCambio.
        rrs.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)


        ' TassoR must not be zero. 1 / 0 on a Double gives Infinity rather than an error, and that
        ' value would then be written to TassoCambio.
        rrs.Fields("TassoCambio").Value = 1 / TassoR

        rrcd4.Update()
        ' Any further rows matched for this contact are deleted, so the transaction keeps a single
        ' net-pay line.
        Do While Not rrs.EOF
            rrs.MoveNext()
            rrs.Delete()
        Loop
        ' Closing the net-pay query frees rrcd4 for the contribution query opened next, because an
        ' ADO recordset that is still open cannot be opened again.
        rrs.Close()

        rrs = Nothing
        ' The lines without a contact are reopened here so that the contribution lines can be
        ' appended to this recordset.
        sql = "Select * from PartitaDoppia"
        sql = sql & vbCrLf & " WHERE (NumeroTransazione = "
        sql = sql & NrTransazione
        sql = sql & vbCrLf & " and idsede = "
        sql = sql & Sede_Passaggio
        sql = sql & vbCrLf & ") and NOT idcontatto >0"
        ' After the delete above, which used the same filter, this query mainly serves as the
        ' target for the AddNew calls that follow.
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        '--------------------------------------   oneri locali  ----------------------------
        If C_Personalizza = True Then

            ' The five slots run in order from 0 to 4 with identical steps. Only the Oneri and
            ' OneriOng boxes and the ArrOneri index change, and each row is saved before the next
            ' AddNew.
            With rrcd4
                ' A contribution line is written only when at least one of its two boxes holds a
                ' value. Both amounts go onto one line on account ArrOneri(0). For example, Oneri0
                ' = 120 and OneriOng0 = 30 give a single line of 150.
                If Not IsNothing.IsNt(Oneri0.Text) Or Not IsNothing.IsNt(OneriOng0.Text) Then
                    .AddNew()
                    .Fields("Correzione").Value = 0

                    .Fields("IdValuta").Value = C_valuta
                    .Fields("idsede").Value = Sede_Passaggio
                    .Fields("numerotransazione").Value = NumeroTransazione.Text
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                    .Fields("dataTransazione").Value = databusta.Text
                    .Fields("dataFattura").Value = databusta.Text
                    .Fields("datareport").Value = datareport.Text

                    ' "Oneri Locali " is 13 characters and the two spaces add 2. With a
                    ' 10-character date, that leaves 35 characters for the contact name before the
                    ' cut at 60.
                    Des = "Oneri Locali " & collaboratore & "  " & databusta.Text

                    If Len(Des) < 61 Then
                        .Fields("Description").Value = Des
                    Else
                        .Fields("Description").Value = Mid$(Des, 1, 60)
                    End If
                    .Fields("Ref_nr").Value = Ref_nr.Text
                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text

                    End If
                    ' Each contribution slot i is booked on account ArrOneri(i) with contact 0.
                    ' Contact 0 is what the later deposit query relies on to find lines without a
                    ' contact.
                    .Fields("idconto").Value = ArrOneri(0)

                    .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                    .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)

                    .Fields("idContatto").Value = 0


                    ' The four amount columns are zeroed first because the lines below add to the
                    ' current column value. The additions therefore start from 0.
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    ' Under Debito the contribution is a withdrawal, and under any other choice it
                    ' is a deposit. With currency 1001 it goes straight into the euro columns. Any
                    ' other currency goes into importo and is then converted to euro.
                    If C_valuta = 1001 Then
                        If Combo1.Text = "Debito" Then

                            ' inizializzazione 057R
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + ImportoTesto(Oneri0.Text) + ImportoTesto(OneriOng0.Text)


                        Else
                            ' inizializzazione 057R
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + ImportoTesto(Oneri0.Text) + ImportoTesto(OneriOng0.Text)


                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            ' 057R
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + ImportoTesto(Oneri0.Text) + ImportoTesto(OneriOng0.Text)


                        Else
                            ' 057R
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + ImportoTesto(Oneri0.Text) + ImportoTesto(OneriOng0.Text)


                        End If
                        ' In a foreign currency, the euro columns are derived from the importo
                        ' amounts just written, using TextValuta at the report date.
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importoprelievi").Value, datareport.Text)
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importodepositi").Value, datareport.Text)

                    End If

                    ' The sign rule matches the net-pay line, so a negative contribution typed in
                    ' ends up on the other side as a positive amount.
                    If .Fields("europrelievi").Value < 0 Then
                        .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                        .Fields("europrelievi").Value = 0
                    End If
                    If .Fields("eurodepositi").Value < 0 Then
                        .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                        .Fields("eurodepositi").Value = 0
                    End If
                    If .Fields("importoprelievi").Value < 0 Then
                        .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                        .Fields("importoprelievi").Value = 0
                    End If
                    If .Fields("importodepositi").Value < 0 Then
                        .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                        .Fields("importodepositi").Value = 0
                    End If

                    .Fields("IdProgettoAdmin").Value = 0

                    ' The badge is filled only for accounts that ValutaIdeale.F_UsaBadge accepts.
                    ' It is taken from the current contact.
                    If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                    End If
                    ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
                    '-------------rif 044 R 
                    If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                        ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                        ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
                    End If
                    '-------------

                    ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR

                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR

                        .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)


                        .Fields("TassoCambio").Value = 1 / TassoR

                    End With
                    ' The slot's row is saved here, before the next slot calls AddNew, so each
                    ' slot ends up as its own line.
                    rrcd4.Update()
                End If

                ' Slot 1 repeats slot 0 with Oneri1, OneriOng1 and account ArrOneri(1). A slot
                ' whose two boxes are both empty adds no row, and the later slots still run.
                If Not IsNothing.IsNt(Oneri1.Text) Or Not IsNothing.IsNt(OneriOng1.Text) Then
                    .AddNew()
                    .Fields("Correzione").Value = 0

                    .Fields("IdValuta").Value = C_valuta
                    .Fields("idsede").Value = Sede_Passaggio
                    .Fields("numerotransazione").Value = NumeroTransazione.Text
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                    .Fields("dataTransazione").Value = databusta.Text
                    .Fields("dataFattura").Value = databusta.Text
                    .Fields("datareport").Value = datareport.Text
                    Des = "Oneri Locali " & collaboratore & "  " & databusta.Text

                    If Len(Des) < 61 Then
                        .Fields("Description").Value = Des
                    Else
                        .Fields("Description").Value = Mid$(Des, 1, 60)
                    End If
                    .Fields("Ref_nr").Value = Ref_nr.Text
                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text

                    End If
                    .Fields("idconto").Value = ArrOneri(1)

                    .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                    .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)

                    .Fields("idContatto").Value = 0

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    If C_valuta = 1001 Then
                        If Combo1.Text = "Debito" Then

                            ' For example, under Debito in euro, an Oneri1 of 200 and an OneriOng1
                            ' of 25 give europrelievi of 225 on this line.
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + ImportoTesto(Oneri1.Text) + ImportoTesto(OneriOng1.Text)


                        Else

                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + ImportoTesto(Oneri1.Text) + ImportoTesto(OneriOng1.Text)


                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + ImportoTesto(Oneri1.Text) + ImportoTesto(OneriOng1.Text)

                        Else

                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + ImportoTesto(Oneri1.Text) + ImportoTesto(OneriOng1.Text)
                        End If
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importoprelievi").Value, datareport.Text)
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importodepositi").Value, datareport.Text)


                    End If

                    If .Fields("europrelievi").Value < 0 Then
                        .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                        .Fields("europrelievi").Value = 0
                    End If
                    If .Fields("eurodepositi").Value < 0 Then
                        .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                        .Fields("eurodepositi").Value = 0
                    End If
                    If .Fields("importoprelievi").Value < 0 Then
                        .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                        .Fields("importoprelievi").Value = 0
                    End If
                    If .Fields("importodepositi").Value < 0 Then
                        .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                        .Fields("importodepositi").Value = 0
                    End If

                    .Fields("IdProgettoAdmin").Value = 0


                    If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                    End If
                    ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
                    '-------------rif 044 R 
                    If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                        ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                        ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
                    End If
                    '-------------

                    ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR

                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR

                        .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)


                        .Fields("TassoCambio").Value = 1 / TassoR

                    End With
                    ' From this point, errors show their description in a message box and then
                    ' continue with the next statement. Later lines are still written after a
                    ' failure.
                    On Error GoTo Trattaerr

                    rrcd4.Update()

                End If

                ' Slot 2 uses Oneri2, OneriOng2 and ArrOneri(2). It sets Trattaerr again just
                ' before its own save, so its Update reports errors whether or not slot 1 ran.
                If Not IsNothing.IsNt(Oneri2.Text) Or Not IsNothing.IsNt(OneriOng2.Text) Then
                    .AddNew()
                    .Fields("Correzione").Value = 0

                    .Fields("IdValuta").Value = C_valuta
                    .Fields("idsede").Value = Sede_Passaggio
                    .Fields("numerotransazione").Value = NumeroTransazione.Text
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                    .Fields("dataTransazione").Value = databusta.Text
                    .Fields("dataFattura").Value = databusta.Text
                    .Fields("datareport").Value = datareport.Text
                    Des = "Oneri Locali " & collaboratore & "  " & databusta.Text
                    If Len(Des) < 61 Then
                        .Fields("Description").Value = Des
                    Else
                        .Fields("Description").Value = Mid$(Des, 1, 60)
                    End If
                    .Fields("Ref_nr").Value = Ref_nr.Text
                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text

                    End If

                    .Fields("idconto").Value = ArrOneri(2)

                    .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                    .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)

                    .Fields("idContatto").Value = 0

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    If C_valuta = 1001 Then
                        If Combo1.Text = "Debito" Then

                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + ImportoTesto(Oneri2.Text) + ImportoTesto(OneriOng2.Text)

                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + ImportoTesto(Oneri2.Text) + ImportoTesto(OneriOng2.Text)

                        End If
                    Else
                        If Combo1.Text = "Debito" Then

                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + ImportoTesto(Oneri2.Text) + ImportoTesto(OneriOng2.Text)

                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + ImportoTesto(Oneri2.Text) + ImportoTesto(OneriOng2.Text)
                        End If
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importoprelievi").Value, datareport.Text)
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importodepositi").Value, datareport.Text)
                    End If

                    If .Fields("europrelievi").Value < 0 Then
                        .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                        .Fields("europrelievi").Value = 0
                    End If
                    If .Fields("eurodepositi").Value < 0 Then
                        .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                        .Fields("eurodepositi").Value = 0
                    End If
                    If .Fields("importoprelievi").Value < 0 Then
                        .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                        .Fields("importoprelievi").Value = 0
                    End If
                    If .Fields("importodepositi").Value < 0 Then
                        .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                        .Fields("importodepositi").Value = 0
                    End If

                    .Fields("IdProgettoAdmin").Value = 0


                    If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) = True Then
                        .Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                    End If
                    ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
                    '-------------rif 044 R 
                    If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                        ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                        ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
                    End If
                    '-------------

                    ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0


                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR

                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR

                        .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)


                        .Fields("TassoCambio").Value = 1 / TassoR

                    End With
                    On Error GoTo Trattaerr

                    rrcd4.Update()

                End If

                ' Slot 3 follows the same steps with Oneri3, OneriOng3 and ArrOneri(3).
                If Not IsNothing.IsNt(Oneri3.Text) Or Not IsNothing.IsNt(OneriOng3.Text) Then
                    .AddNew()
                    .Fields("Correzione").Value = 0

                    .Fields("IdValuta").Value = C_valuta
                    .Fields("idsede").Value = Sede_Passaggio
                    .Fields("numerotransazione").Value = NumeroTransazione.Text
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                    .Fields("dataTransazione").Value = databusta.Text
                    .Fields("dataFattura").Value = databusta.Text
                    .Fields("datareport").Value = datareport.Text

                    Des = "Oneri Locali " & collaboratore & "  " & databusta.Text

                    If Len(Des) < 61 Then
                        .Fields("Description").Value = Des
                    Else
                        .Fields("Description").Value = Mid$(Des, 1, 60)
                    End If
                    .Fields("Ref_nr").Value = Ref_nr.Text
                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text

                    End If
                    .Fields("idconto").Value = ArrOneri(3)

                    .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                    .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)

                    .Fields("idContatto").Value = 0

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    If C_valuta = 1001 Then
                        If Combo1.Text = "Debito" Then

                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + ImportoTesto(Oneri3.Text) + ImportoTesto(OneriOng3.Text)
                        Else

                            '057r
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + ImportoTesto(Oneri3.Text) + ImportoTesto(OneriOng3.Text)


                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            '057r
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + ImportoTesto(Oneri3.Text) + ImportoTesto(OneriOng3.Text)


                        Else

                            '057r
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + ImportoTesto(Oneri3.Text) + ImportoTesto(OneriOng3.Text)

                        End If
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importoprelievi").Value, datareport.Text)
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importodepositi").Value, datareport.Text)

                    End If

                    If .Fields("europrelievi").Value < 0 Then
                        .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                        .Fields("europrelievi").Value = 0
                    End If
                    If .Fields("eurodepositi").Value < 0 Then
                        .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                        .Fields("eurodepositi").Value = 0
                    End If
                    If .Fields("importoprelievi").Value < 0 Then
                        .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                        .Fields("importoprelievi").Value = 0
                    End If
                    If .Fields("importodepositi").Value < 0 Then
                        .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                        .Fields("importodepositi").Value = 0
                    End If

                    .Fields("IdProgettoAdmin").Value = 0


                    If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) = True Then
                        .Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                    End If
                    ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
                    '-------------rif 044 R 
                    If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                        ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                        ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
                    End If
                    '-------------

                    ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR

                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR

                        .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)


                        .Fields("TassoCambio").Value = 1 / TassoR

                    End With


                    ' Cn_rcd1Update receives the recordset with the pending new row. Slots 3 and
                    ' 4, the IRPEF line and the deposit line are saved this way rather than by
                    ' calling Update directly.
                    Cn_rcd1Update(rrcd4)
                End If

                ' Slot 4 reads ArrOneri(4), so ArrOneri needs at least five entries for these
                ' fixed slots. The deposit query instead loops over Controlli entries.
                If Not IsNothing.IsNt(Oneri4.Text) Or Not IsNothing.IsNt(OneriOng4.Text) Then
                    .AddNew()
                    .Fields("Correzione").Value = 0

                    .Fields("IdValuta").Value = C_valuta
                    .Fields("idsede").Value = Sede_Passaggio
                    .Fields("numerotransazione").Value = NumeroTransazione.Text
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                    .Fields("dataTransazione").Value = databusta.Text
                    .Fields("dataFattura").Value = databusta.Text
                    .Fields("datareport").Value = datareport.Text
                    Des = "Oneri Locali " & collaboratore & "  " & databusta.Text

                    If Len(Des) < 61 Then
                        .Fields("Description").Value = Des
                    Else
                        .Fields("Description").Value = Mid$(Des, 1, 60)
                    End If
                    .Fields("Ref_nr").Value = Ref_nr.Text
                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text

                    End If
                    .Fields("idconto").Value = ArrOneri(4)

                    .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                    .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)

                    .Fields("idContatto").Value = 0

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    If C_valuta = 1001 Then
                        If Combo1.Text = "Debito" Then

                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + ImportoTesto(Oneri4.Text) + ImportoTesto(OneriOng4.Text)

                        Else

                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + ImportoTesto(Oneri4.Text) + ImportoTesto(OneriOng4.Text)
                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + ImportoTesto(Oneri4.Text) + ImportoTesto(OneriOng4.Text)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + ImportoTesto(Oneri4.Text) + ImportoTesto(OneriOng4.Text)
                        End If
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importoprelievi").Value, datareport.Text)
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, .Fields("importodepositi").Value, datareport.Text)


                    End If

                    If .Fields("europrelievi").Value < 0 Then
                        .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                        .Fields("europrelievi").Value = 0
                    End If
                    If .Fields("eurodepositi").Value < 0 Then
                        .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                        .Fields("eurodepositi").Value = 0
                    End If
                    If .Fields("importoprelievi").Value < 0 Then
                        .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                        .Fields("importoprelievi").Value = 0
                    End If
                    If .Fields("importodepositi").Value < 0 Then
                        .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                        .Fields("importodepositi").Value = 0
                    End If

                    .Fields("IdProgettoAdmin").Value = 0


                    If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) = True Then
                        .Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                    End If
                    ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
                    '-------------rif 044 R 
                    If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                        ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                        ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
                    End If
                    '-------------

                    ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
                    ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0


                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR

                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR

                        .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)


                        .Fields("TassoCambio").Value = 1 / TassoR

                    End With
                    Cn_rcd1Update(rrcd4)

                End If
            End With
        ElseIf IsNothing.IsNt(Irpef) Then
            ' Unlike the select used for updating, this delete ignores idcontatto and removes
            ' every row on C_Irpef for the transaction and site.
            sql = "delete  from PartitaDoppia"
            sql = sql & vbCrLf & " WHERE NumeroTransazione = "
            sql = sql & NrTransazione
            sql = sql & vbCrLf & " and idsede = "
            sql = sql & Sede_Passaggio
            sql = sql & vbCrLf & " and idconto =  " & C_Irpef
            EseguiSqlComm(sql)

        Else

            '---------------------------- scrittura del  conto  IRPEF dipendente -----------
            rrIrpef = rrcd4
            sql = "Select * from PartitaDoppia"
            sql = sql & vbCrLf & " WHERE NumeroTransazione = "
            sql = sql & NrTransazione
            sql = sql & vbCrLf & " and idsede = "
            sql = sql & Sede_Passaggio
            sql = sql & vbCrLf & " and idconto =  " & C_Irpef
            sql = sql & vbCrLf & " and NOT idcontatto >0"
            ' The search is for an existing IRPEF line without a contact. If one is found its
            ' values are replaced; otherwise a zeroed line is added.
            rrIrpef.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrIrpef.EOF Then

                rrIrpef.AddNew()
                rrIrpef.Fields("Correzione").Value = 0
                rrIrpef.Fields("europrelievi").Value = 0
                rrIrpef.Fields("eurodepositi").Value = 0
                rrIrpef.Fields("importoprelievi").Value = 0
                rrIrpef.Fields("importodepositi").Value = 0

            Else

                rrIrpef.MoveFirst()

            End If

            rrIrpef.Fields("IdSedeCompetenza").Value = C_SedeCompetenza

            rrIrpef.Fields("IdSedeAmm").Value = C_SedeAmm
            rrIrpef.Fields("dataTransazione").Value = databusta.Text
            rrIrpef.Fields("dataFattura").Value = databusta.Text

            ' The IRPEF line reuses the Oneri Locali description with the contact name and
            ' pay-slip date, cut to 60 characters in the same way.
            Des = "Oneri Locali " & collaboratore & "  " & databusta.Text

            If Len(Des) < 61 Then
                rrIrpef.Fields("Description").Value = Des
            Else
                rrIrpef.Fields("Description").Value = Mid$(Des, 1, 60)
            End If
            rrIrpef.Fields("Ref_nr").Value = Ref_nr.Text
            If Not IsDBNull(NrPr.Text) Then
                rrIrpef.Fields("NrPr").Value = NrPr.Text

            End If

            ' The IRPEF line is booked on C_Irpef. Its project and group come from that account,
            ' with the group passing through CdConto8.
            rrIrpef.Fields("idconto").Value = C_Irpef
            rrIrpef.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(rrIrpef.Fields("idconto").Value)
            CdConto8 = Funzioni_base.Conto_Collegato(rrIrpef.Fields("idconto").Value)
            rrIrpef.Fields("IdGruppo").Value = CdConto8
            rrIrpef.Fields("idContatto").Value = 0
            rrIrpef.Fields("datareport").Value = datareport.Text
            ' Under Debito the IRPEF amount is a withdrawal, and under any other choice it is a
            ' deposit. It follows the same euro or importo split as the other lines.
            If C_valuta = 1001 Then
                If Combo1.Text = "Debito" Then
                    ' For example, under Debito in euro with an IrpefLorda of 300, a new row's
                    ' europrelievi starts at 0 from the AddNew step and ends at 300.
                    rrIrpef.Fields("europrelievi").Value = rrIrpef.Fields("europrelievi").Value + Irpef
                Else
                    rrIrpef.Fields("eurodepositi").Value = rrIrpef.Fields("eurodepositi").Value + Irpef
                End If
            Else
                If Combo1.Text = "Debito" Then
                    rrIrpef.Fields("importoprelievi").Value = rrIrpef.Fields("importoprelievi").Value + Irpef
                Else
                    rrIrpef.Fields("importodepositi").Value = rrIrpef.Fields("importoprelievi").Value + Irpef
                End If
                ' In a foreign currency, both euro columns are converted from the importo pair at
                ' the report date, as on the other lines.
                rrIrpef.Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, rrIrpef.Fields("importoprelievi").Value, datareport.Text)
                rrIrpef.Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, rrIrpef.Fields("importodepositi").Value, datareport.Text)

            End If
            If rrIrpef.Fields("europrelievi").Value < 0 Then
                rrIrpef.Fields("eurodepositi").Value = rrIrpef.Fields("europrelievi").Value * -1
                rrIrpef.Fields("europrelievi").Value = 0
            End If
            If rrIrpef.Fields("eurodepositi").Value < 0 Then
                rrIrpef.Fields("europrelievi").Value = rrIrpef.Fields("eurodepositi").Value * -1
                rrIrpef.Fields("eurodepositi").Value = 0
            End If
            If rrIrpef.Fields("importoprelievi").Value < 0 Then
                rrIrpef.Fields("importodepositi").Value = rrIrpef.Fields("importoprelievi").Value * -1
                rrIrpef.Fields("importoprelievi").Value = 0
            End If
            If rrIrpef.Fields("importodepositi").Value < 0 Then
                rrIrpef.Fields("importoprelievi").Value = rrIrpef.Fields("importodepositi").Value * -1
                rrIrpef.Fields("importodepositi").Value = 0
            End If

            ' Here IdValuta, idsede and the transaction number are written after the amounts. The
            ' contribution lines set them before.
            rrIrpef.Fields("IdValuta").Value = C_valuta
            rrIrpef.Fields("idsede").Value = Sede_Passaggio
            rrIrpef.Fields("numerotransazione").Value = NumeroTransazione.Text

            rrIrpef.Fields("idprogettorendiconto").Value = Cd_Progetto

            If ValutaIdeale.F_UsaBadge(rrIrpef.Fields("idconto").Value) Then
                rrIrpef.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)

            End If
            ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
            ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
            '-------------rif 044 R 
            If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
            End If
            '-------------

            ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
            ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0


            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)
                .Fields("TassoCambio").Value = 1 / TassoR

            End With

            ' The IRPEF row is saved through Cn_rcd1Update, and the recordset is then closed and
            ' released.
            Cn_rcd1Update(rrcd4)
            rrIrpef.Close()
            rrIrpef = Nothing

            ' Each slot whose Oneri and OneriOng boxes are both empty and whose ArrOneri account
            ' is set has its rows on that account, for this transaction and site, deleted. A slot
            ' holding any value is left as it is.
            If C_Personalizza = True Then
                If Not IsNothing.IsNt(Oneri0.Text) Or Not IsNothing.IsNt(OneriOng0.Text) Then

                ElseIf Not IsNothing.IsNt(ArrOneri(0)) Then
                    sql = "delete from PartitaDoppia"
                    sql = sql & vbCrLf & " WHERE NumeroTransazione = "
                    sql = sql & NrTransazione
                    sql = sql & vbCrLf & " and idsede = "
                    sql = sql & Sede_Passaggio
                    sql = sql & vbCrLf & " and idconto =  " & ArrOneri(0)
                    EseguiSqlComm(sql)
                End If

                If Not IsNothing.IsNt(Oneri1.Text) Or Not IsNothing.IsNt(OneriOng1.Text) Then

                ElseIf Not IsNothing.IsNt(ArrOneri(1)) Then
                    sql = "delete from PartitaDoppia"
                    sql = sql & vbCrLf & " WHERE NumeroTransazione = "
                    sql = sql & NrTransazione
                    sql = sql & vbCrLf & " and idsede = "
                    sql = sql & Sede_Passaggio
                    sql = sql & vbCrLf & " and idconto =  " & ArrOneri(1)
                    cn.Execute(sql)
                End If

                If Not IsNothing.IsNt(Oneri2.Text) Or Not IsNothing.IsNt(OneriOng2.Text) Then

                ElseIf Not IsNothing.IsNt(ArrOneri(2)) Then
                    sql = "delete from PartitaDoppia"
                    sql = sql & vbCrLf & " WHERE NumeroTransazione = "
                    sql = sql & NrTransazione
                    sql = sql & vbCrLf & " and idsede = "
                    sql = sql & Sede_Passaggio
                    sql = sql & vbCrLf & " and idconto =  " & ArrOneri(2)
                    cn.Execute(sql)
                End If


                If Not IsNothing.IsNt(Oneri3.Text) Or Not IsNothing.IsNt(OneriOng3.Text) Then

                ElseIf Not IsNothing.IsNt(ArrOneri(3)) Then
                    sql = "delete from PartitaDoppia"
                    sql = sql & vbCrLf & " WHERE NumeroTransazione = "
                    sql = sql & NrTransazione
                    sql = sql & vbCrLf & " and idsede = "
                    sql = sql & Sede_Passaggio
                    sql = sql & vbCrLf & " and idconto =  " & ArrOneri(3)
                    cn.Execute(sql)
                End If

                If Not IsNothing.IsNt(Oneri4.Text) Or Not IsNothing.IsNt(OneriOng4.Text) Then

                ElseIf Not IsNothing.IsNt(ArrOneri(4)) Then
                    sql = "delete from PartitaDoppia"
                    sql = sql & vbCrLf & " WHERE NumeroTransazione = "
                    sql = sql & NrTransazione
                    sql = sql & vbCrLf & " and idsede = "
                    sql = sql & Sede_Passaggio
                    sql = sql & vbCrLf & " and idconto =  " & ArrOneri(4)
                    cn.Execute(sql)
                End If
            End If
        End If


        ' The deposit line is written only when the eurodepositi box holds a number and is not
        ' empty. Otherwise no deposit line is written or changed.
        If Not IsNumeric(eurodepositi.Text) Then

        ElseIf IsNothing.IsNt(eurodepositi.Text) Then 'modifica del 13-gennaio-2012

        Else

            ' rrcd4 is closed here so that it can be reopened, under the name rrDeposito, on the
            ' deposit query.
            rrcd4.Close()
            '----------------------------------------scrittura deposito ------------------
            rrDeposito = rrcd4
            sql = "Select * from PartitaDoppia"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (NumeroTransazione = "
            sql = sql & NrTransazione
            sql = sql & vbCrLf & " and idsede = "
            sql = sql & Sede_Passaggio
            ' The base filter matches every line of the transaction and site. The conditions
            ' appended below narrow it to the deposit line.
            sql = sql & vbCrLf & ")"

            ' The deposit query excludes the IRPEF account, every configured contribution account
            ' and any row with a contact. What remains is the existing deposit line.
            If Not IsNothing.IsNt(C_Irpef) Then
                ' The IRPEF exclusion is added only when C_Irpef is set, so with no IRPEF account
                ' that condition is absent from the query.
                sql = sql & vbCrLf & " and (not idconto =  " & C_Irpef & ")"
            End If
            If C_Personalizza = True Then
                ' Controlli is the number of contribution slots, so indexes 0 to Controlli - 1 of
                ' ArrOneri are checked.
                NrControlli = Controlli - 1
                For i = 0 To NrControlli
                    If Not IsNothing.IsNt(ArrOneri(i)) Then
                        ' For example, with Controlli 3 and ArrOneri holding 4101, 4102 and 4103,
                        ' this loop appends NOT IDConto conditions for those three accounts,
                        ' skipping any empty entry.
                        sql = sql & vbCrLf & " AND (NOT IDConto =  " & ArrOneri(i) & ")"
                    End If
                Next i
                NrOneri = Controlli - 1
                For i = 0 To NrOneri
                    If Not IsNothing.IsNt(ArrOneri(i)) Then
                        sql = sql & vbCrLf & " AND (NOT IDConto =  " & ArrOneri(i) & ")"
                    End If
                Next i
            End If
            ' Rows with a contact of 0 or null both count as having no contact here.
            sql = sql & vbCrLf & " AND ( (IDContatto = 0) or (IDContatto is null))"
            ' Failures on opening the deposit query, and on everything after it, are reported in a
            ' message box and then execution carries on.
            On Error GoTo Trattaerr
            rrDeposito.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            'possibilità che non siano state inserite le spese e le le irpef
            If rrDeposito.EOF Then

                ' A new deposit row starts with all four amounts at 0, so the side not written
                ' below stays 0.
                rrDeposito.AddNew()
                rrDeposito.Fields("Correzione").Value = 0
                rrDeposito.Fields("europrelievi").Value = 0
                rrDeposito.Fields("eurodepositi").Value = 0
                rrDeposito.Fields("importoprelievi").Value = 0
                rrDeposito.Fields("importodepositi").Value = 0

            Else
                ' When a deposit row exists, the cursor sits on the first matching row after Open,
                ' and that row is the one overwritten.
                rrDeposito.Fields("Correzione").Value = 0

            End If

            OneriValutaDep = 100

            rrDeposito.Fields("IdSedeCompetenza").Value = C_SedeCompetenza

            rrDeposito.Fields("IdSedeAmm").Value = C_SedeAmm
            rrDeposito.Fields("dataTransazione").Value = databusta.Text
            rrDeposito.Fields("dataFattura").Value = databusta.Text
            ' A typed description takes priority and is cut to 60 characters, as on the net-pay
            ' line.
            If Not IsNothing.IsNt(CampoDes.Text) Then
                If Len(CampoDes.Text) < 61 Then
                    rrDeposito.Fields("Description").Value = CampoDes.Text
                Else
                    rrDeposito.Fields("Description").Value = Mid$(CampoDes.Text, 1, 60)
                End If
            Else
                ' With no description typed in, the deposit description is built from the
                ' DataCombo1 text and the pay-slip date, then cut to 60 characters.
                rrDeposito.Fields("Description").Value = Strings.Left("Emolumento " & DataCombo1.Text & " " & databusta.Text, 60)
            End If
            rrDeposito.Fields("Ref_nr").Value = Ref_nr.Text

            If Not IsDBNull(NrPr.Text) Then
                rrDeposito.Fields("NrPr").Value = NrPr.Text

            End If
            ' The deposit is booked on Cd_conto, with group and project derived from that account.
            rrDeposito.Fields("idconto").Value = Cd_conto

            rrDeposito.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrDeposito.Fields("idconto").Value)
            rrDeposito.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(rrDeposito.Fields("idconto").Value)
            ' Contact 0 is what lets the deposit query find this row again the next time the same
            ' transaction is saved.
            rrDeposito.Fields("idContatto").Value = 0
            rrDeposito.Fields("datareport").Value = datareport.Text

            ' The deposit goes on the opposite side from the net pay and the contributions. Under
            ' Debito it is a deposit, and under any other choice it is a withdrawal. This is what
            ' lets it balance the transaction.
            If C_valuta = 1001 Then
                If Combo1.Text = "Debito" Then

                    ' For example, under Debito in euro with a net pay of 900, Oneri0 of 100,
                    ' OneriOng0 of 50 and an eurodepositi box of 1000: withdrawals are 900 + 150
                    ' and the deposit is 1000 + 50, so the sides match at 1050.
                    rrDeposito.Fields("eurodepositi").Value = Deposito
                Else
                    ' end correction 057R to negativo sign
                    rrDeposito.Fields("europrelievi").Value = Deposito
                End If
            Else
                If Combo1.Text = "Debito" Then

                    rrDeposito.Fields("importodepositi").Value = Deposito

                Else
                    rrDeposito.Fields("importoprelievi").Value = Deposito

                End If
                ' Both euro columns are derived from the importo pair, so each euro amount follows
                ' its importo counterpart.
                rrDeposito.Fields("eurodepositi").Value = CambiUtilizza.Cambio(TextValuta, rrDeposito.Fields("importodepositi").Value, datareport.Text)
                rrDeposito.Fields("europrelievi").Value = CambiUtilizza.Cambio(TextValuta, rrDeposito.Fields("importoprelievi").Value, datareport.Text)


            End If

            If rrDeposito.Fields("europrelievi").Value < 0 Then
                rrDeposito.Fields("eurodepositi").Value = rrDeposito.Fields("europrelievi").Value * -1
                rrDeposito.Fields("europrelievi").Value = 0
            End If
            If rrDeposito.Fields("eurodepositi").Value < 0 Then
                rrDeposito.Fields("europrelievi").Value = rrDeposito.Fields("eurodepositi").Value * -1
                rrDeposito.Fields("eurodepositi").Value = 0

            End If
            If rrDeposito.Fields("importoprelievi").Value < 0 Then
                rrDeposito.Fields("importodepositi").Value = rrDeposito.Fields("importoprelievi").Value * -1
                rrDeposito.Fields("importoprelievi").Value = 0
            End If
            If rrDeposito.Fields("importodepositi").Value < 0 Then
                rrDeposito.Fields("importoprelievi").Value = rrDeposito.Fields("importodepositi").Value * -1
                rrDeposito.Fields("importodepositi").Value = 0
            End If
            ' Currency, site and transaction number are written after the amounts, as on the IRPEF
            ' line.
            rrDeposito.Fields("IdValuta").Value = C_valuta
            rrDeposito.Fields("idsede").Value = Sede_Passaggio
            rrDeposito.Fields("numerotransazione").Value = NumeroTransazione.Text

            rrDeposito.Fields("idprogettorendiconto").Value = Cd_Progetto

            If ValutaIdeale.F_UsaBadge(rrDeposito.Fields("idconto").Value) Then
                rrDeposito.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)

            End If
            ModuliUniversali.rrcd4.Fields("DValuta").Value = 0
            ModuliUniversali.rrcd4.Fields("AValuta").Value = 0
            '-------------rif 044 R 
            If ModuliUniversali.rrcd4.Fields("IdValuta").Value = 1001 Then
                ModuliUniversali.rrcd4.Fields("importodepositi").Value = ModuliUniversali.rrcd4.Fields("eurodepositi").Value
                ModuliUniversali.rrcd4.Fields("importoprelievi").Value = ModuliUniversali.rrcd4.Fields("europrelievi").Value
            End If
            '-------------

            ModuliUniversali.rrcd4.Fields("DValuta").Value = ModuliUniversali.rrcd4.Fields("importodepositi").Value * 0
            ModuliUniversali.rrcd4.Fields("AValuta").Value = ModuliUniversali.rrcd4.Fields("importoprelievi").Value * 0

            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * TassoR
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * TassoR
                .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaCambio)
                .Fields("TassoCambio").Value = 1 / TassoR
            End With

            ' The deposit row is saved through Cn_rcd1Update before the recordset is closed.
            Cn_rcd1Update(rrcd4)
            ' Closing and clearing rrDeposito leaves rrcd4 closed. The balance check below works
            ' on rrcd1 and rrcd2 instead.
            rrDeposito.Close()

            rrDeposito = Nothing
        End If

        ' The last step forces the transaction to balance in euro. It sums eurodepositi minus
        ' europrelievi over every line of this transaction and site. Any remainder is taken off
        ' the eurodepositi of the line with the largest eurodepositi. For example, deposits of
        ' 1000.01 and withdrawals of 1000.00 leave 0.01, so that line's eurodepositi drops by 0.01
        ' and the sum becomes zero. Only the euro columns are adjusted; importo and rendiconto
        ' columns keep their values.
        sql = "Select Sum(Eurodepositi-europrelievi) as Euro from PartitaDoppia"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (NumeroTransazione = "
        sql = sql & NrTransazione
        sql = sql & vbCrLf & ") and (idsede = "
        sql = sql & Sede_Passaggio
        sql = sql & vbCrLf & ")"
        ' The query returns one row holding the signed euro total of the transaction. Deposits
        ' count as positive and withdrawals as negative.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The sum is null when the transaction has no lines, and then no adjustment is made.
        If Not IsNothing.IsNt(rrcd1.Fields("Euro").Value) Then

            Dim EuroRec As Decimal
            ' EuroRec keeps the remainder, whatever its sign, for the adjustment below.
            EuroRec = rrcd1.Fields("Euro").Value
            sql = "Select * from PartitaDoppia"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (NumeroTransazione = "
            sql = sql & NrTransazione
            sql = sql & vbCrLf & ") and (idsede = "
            sql = sql & Sede_Passaggio
            sql = sql & vbCrLf & ")  order by Eurodepositi"
            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd2.EOF Then
                ' Rows are ordered by Eurodepositi ascending, so MoveLast lands on the line with
                ' the largest eurodepositi.
                rrcd2.MoveLast()
                ' A negative remainder works the other way: -0.02, when withdrawals exceed
                ' deposits by 0.02, raises that line's eurodepositi by 0.02.
                rrcd2.Fields("eurodepositi").Value = rrcd2.Fields("eurodepositi").Value - EuroRec
                rrcd2.Update()
            End If
            ' rrcd2 is closed inside the branch that opened it, and rrcd1 is closed below on both
            ' paths.
            rrcd2.Close()
        End If

        rrcd1.Close()
        ' Close_rrcd is called last, after the recordsets used here have been closed.
        Call Close_rrcd()
        ' Exit Sub keeps the normal path from running into the Trattaerr label below.
        Exit Sub


' This handler shows the error text and resumes at the statement after the one that failed. The
' sub never stops partway because of it.
Trattaerr:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Empty text, as judged by IsNothing.IsNt, returns 0. Any other text is converted by adding 0,
    ''' so "150" gives 150, while text that is not a number raises a conversion error for the caller
    ''' to handle.
    ''' </summary>
    Private Function ImportoTesto(ByVal Testo As String) As Double
        If IsNothing.IsNt(Testo) Then
            Return 0
        End If
        Return Testo + 0
    End Function
End Class
