' Posts a salary into the double-entry table PartitaDoppia, using amounts, dates and choices from
' the I_PD form and module-level state such as PD_Contatto, PD_Val, PD_ProgR and BPL_iii.
' BPLRegistraStipendi writes a net-pay row on the contact's account, then either up to five charge
' rows or one IRPEF row, then a gross-pay row on the opposite side. Optional payment and advance
' transactions follow as paired rows, each under a fresh number. Every row follows one pattern:
' AddNew, fill fields, place the amount by side and currency, flip negatives, derive reporting
' figures from one rate, then Cn_rcd1Update.
Partial Module I_PD_Contab


    ''' <summary>
    ''' Works in a fixed order. It reads the inputs and builds the gross total, loads the contact's
    ''' name for descriptions, and fixes the transaction number and reporting rate. It then adds the
    ''' salary rows to rrcd4. The payment and advance sections each reopen rrcd4 with TblOutput,
    ''' take a new number and reuse the rate from the start, so those steps must come first. When no
    ''' payment, bank account or advance applies, the method returns early through Close_rrcd after
    ''' the salary transaction.
    ''' </summary>
    Private Sub BPLRegistraStipendi()

        Dim Importo_Da_Registrare As Decimal
        Dim Importo_depositi As Decimal
        Dim Importo_Prelievi As Decimal
        Dim Importo_euroDepositi As Decimal
        Dim Importo_euroPrelievi As Decimal
        ' Savap receives the group linked to the IRPEF account before that group is written to
        ' IdGruppo on the IRPEF row.
        Dim Savap As Double
        ' Eurodepositi is the amount of the closing gross-pay row; despite the name it is placed
        ' in local or euro columns according to PD_Val.
        Dim Eurodepositi As Decimal

        Dim S_IrpefLorda As Decimal
        Dim S_Netto As Decimal
        Dim S_BPLRimborso As Decimal
        ' Read once below and used for every row this method writes, including the payment and
        ' advance transactions: local amounts are multiplied by it and its inverse is stored as
        ' TassoCambio.
        Dim BPL_Tasso_Rendiconto As Double

        S_Netto = 0
        ' The net amount for the first row comes from BPLEmolumentoNetto. CDbl raises an error on
        ' blank or non-numeric text, and no error handler is active yet, so the box must hold a
        ' number when the method starts.
        Importo_Da_Registrare = CDbl(I_PD.BPLEmolumentoNetto.Text) + 0
        Importo_Da_Registrare = CDbl(I_PD.BPLEmolumentoNetto.Text) + 0
        Importo_depositi = 0
        Importo_Prelievi = 0
        Importo_euroDepositi = 0
        Importo_euroPrelievi = 0

        ' The gross IRPEF figure is used only when BPLC_Personalizza is False, for the single tax
        ' row written instead of the charge rows. It has the same numeric precondition as the net
        ' amount.
        S_IrpefLorda = CDbl(I_PD.BPLIrpefLorda.Text) + 0
        S_BPLRimborso = 0

        ' The gross-row total starts from BPLEurodepositi. When BPLC_Personalizza is True, each
        ' non-blank BPLOneriOng box is added to it. Example: 1000 with BPLOneriOng0 = 50 and
        ' BPLOneriOng3 = 20 gives 1070.
        Eurodepositi = CDbl(I_PD.BPLEurodepositi.Text) + 0
        Eurodepositi = CDbl(I_PD.BPLEurodepositi.Text) + 0

        ' Only the five BPLOneriOng boxes add to the gross total. The matching BPLOneri boxes take
        ' part only in the charge rows, where each row carries the sum of its BPLOneri and
        ' BPLOneriOng pair.
        If BPLC_Personalizza = True Then
            If Not IsNt(I_PD.BPLOneriOng0.Text) Then
                Eurodepositi = Eurodepositi + (CDbl(I_PD.BPLOneriOng0.Text) + 0)
            End If

            If Not IsNt(I_PD.BPLOneriOng1.Text) Then
                Eurodepositi = Eurodepositi + (CDbl(I_PD.BPLOneriOng1.Text) + 0)
            End If

            If Not IsNt(I_PD.BPLOneriOng2.Text) Then
                Eurodepositi = Eurodepositi + (CDbl(I_PD.BPLOneriOng2.Text) + 0)
            End If

            If Not IsNt(I_PD.BPLOneriOng3.Text) Then
                Eurodepositi = Eurodepositi + (CDbl(I_PD.BPLOneriOng3.Text) + 0)
            End If

            If Not IsNt(I_PD.BPLOneriOng4.Text) Then
                Eurodepositi = Eurodepositi + (CDbl(I_PD.BPLOneriOng4.Text) + 0)
            End If
        Else
            Eurodepositi = Eurodepositi
        End If

        ' Builds the contact lookup by appending PD_Contatto directly to the SQL text, so
        ' PD_Contatto must hold a plain numeric id for the query to parse.
        TblInput = "Select * from contatti where idcontatto = "

        TblInput = TblInput & PD_Contatto
        ' The recordset is only read here. MoveFirst needs at least one matching contact, because
        ' on an empty recordset it raises an error, and no error handler is active yet at this
        ' point.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd0.MoveFirst()
        ' PD_CollaboratoreL takes the contact's nomesocietà value and is built into the
        ' descriptions of the net, charge, IRPEF, payment and advance rows. PD_TipoAnagrafica is
        ' stored but not read again in this method.
        PD_CollaboratoreL = rrcd0.Fields("nomesocietà").Value

        PD_TipoAnagrafica = rrcd0.Fields("IdTipoAnagrafica").Value

        rrcd0.Close()

        ' A reporting project above 10000001 replaces PD_SedeCom with the office returned by
        ' Sede_progetto for that project. Otherwise PD_SedeCom keeps its previous value. Either
        ' way it is stamped as IdSedeCompetenza on every row below.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If

        ' This runs before any row exists. BPL_iii is the value then written to numerotransazione
        ' on each salary row and shown in BPLNumeroTransazione afterwards. The payment and advance
        ' sections call the same routine again before their own rows.
        AggiornaProgressivoPrimaNota(BPL_iii)

        ' Leggo la Valuta corrente e trovo il Rendiconto di Riferimento

        On Error Resume Next

        ' From the On Error Resume Next above onward, a failing statement is skipped and execution
        ' continues with the next one. The rate is looked up once from the currency string, the
        ' report date and PD_ProgR. If the lookup fails, the rate keeps its initial value of 0.
        BPL_Tasso_Rendiconto = F_TassoRendiconto(StringaValuta(PD_Val), I_PD.BPLDataReport.Text, PD_ProgR)

        ' The idtransazione = 0 filter only gives rrcd4 an updatable recordset on PartitaDoppia;
        ' any rows it returns are never read, and every posting row is created with AddNew.
        ' TblOutput is reused later to reopen rrcd4 for the payment and advance transactions.
        TblOutput = "Select * from PartitaDoppia where idtransazione =0"

        With rrcd4
            ' rrcd4 stays open across all salary rows, with each finished row handed to
            ' Cn_rcd1Update before the next AddNew. It is closed at the Fine label.
            .Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' Net-salary row on the contact's own account. The five flag fields start at 0 on
            ' every row this method adds.
            .AddNew()
            .Fields("Definito").Value = 0
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("ReportLocked").Value = 0
            .Fields("EtsLocked").Value = 0
            ' The transaction and invoice dates both take the envelope date BPLDatabusta.
            ' DataReport takes the report date, which is also the date passed to Cambio and to the
            ' rate lookup.
            .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
            .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
            .Fields("DataReport").Value = I_PD.BPLDataReport.Text

            ' Id_LinguaClient "IT" selects the "Emolumento" prefix; any other value selects
            ' "Salary". If the text would not fit in 60 characters, the prefix is dropped and name
            ' plus date are cut by Mid. Example: a 58-character name with a 10-character date
            ' keeps the name, one space and the first character of the date.
            If Id_LinguaClient = "IT" Then
                If Len("Emolumento " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text) < 61 Then
                    .Fields("Description").Value = "Emolumento " & PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text
                Else
                    .Fields("Description").Value = Mid(PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text, 1, 60)
                End If
            Else
                If Len("Salary " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text) < 61 Then
                    .Fields("Description").Value = "Salary " & PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text
                Else
                    .Fields("Description").Value = Mid(PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text, 1, 60)
                End If
            End If
            ' Ref_Nr stays empty on the net row, while the charge rows and the gross row copy
            ' BPLRef_Nr.
            .Fields("Ref_Nr").Value = ""

            If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                .Fields("NrPr").Value = I_PD.BPLNrPr.Text
            End If

            ' Order matters here. The account is looked up from the idContatto field just written,
            ' through IdContoRiLeggi, and the group is then looked up from that account through
            ' Conto_Collegato.
            .Fields("idContatto").Value = PD_Contatto
            .Fields("idconto").Value = IdContoRiLeggi(.Fields("idContatto").Value)
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            ' The net row always goes to the fixed project id 10000001. The charge rows and the
            ' gross row instead take the project linked to their account through
            ' Progetto_Collegato.
            .Fields("idprogetto").Value = 10000001

            ' A badge is written only when F_UsaBadge accepts the row's account, and its value
            ' always comes from the contact. The same pattern is used on the later rows.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            ' The reporting project decides both the rate already read and the IsoValuta stored
            ' further down. The offices come from PD_SedeAmm and PD_SedeCom.
            .Fields("idprogettorendiconto").Value = PD_ProgR
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdSedeCompetenza").Value = PD_SedeCom
            ' All four amount columns start at zero. Only the side chosen below then holds a
            ' value, and the sign checks act on a row with no leftovers.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            '-------------------------------------------------
            '
            'Verifica se trattasi di valuta in Euro o Locale
            '
            '--------------------------------------------------
            If PD_Val > 1001 Then
                '--------------------------------------------------
                ' Valuta Locale
                '--------------------------------------------------
                If I_PD.BPLCombo1.Text = "Credito" Then
                    ' For PD_Val above 1001 the net amount goes into the local columns: the
                    ' deposit side when BPLCombo1 reads "Credito", the withdrawal side otherwise.
                    ' Cambio then converts each local column with BPLDcValuta at the report date,
                    ' so the zero side is converted as well.
                    .Fields("importodepositi").Value = Importo_Da_Registrare
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                Else
                    .Fields("importodepositi").Value = 0
                    ' Any BPLCombo1 text other than "Credito", including an empty box, lands here
                    ' and books the net amount as a local withdrawal.
                    .Fields("importoprelievi").Value = Importo_Da_Registrare
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0

                    .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                End If
            Else
                If I_PD.BPLCombo1.Text = "Credito" Then
                    ' For PD_Val of 1001 or less, the net amount goes straight into the euro
                    ' columns with no conversion. The local columns are filled from them further
                    ' down when IdValuta is 1001.
                    .Fields("eurodepositi").Value = Importo_Da_Registrare
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0

                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    ' Here too any text other than "Credito" books the amount as a withdrawal,
                    ' this time in the euro column.
                    .Fields("europrelievi").Value = Importo_Da_Registrare

                End If
            End If

            ' A negative amount moves to the opposite column as a positive. Example: europrelievi
            ' -150 becomes eurodepositi 150 with europrelievi 0. The euro pair is checked before
            ' the local pair and withdrawals before deposits. Each move overwrites the other
            ' column, so a value already there would be replaced.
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
            'Ragione sul tasso di cambio della riga corrente

            .Fields("IdValuta").Value = PD_Val
            ' Currency, office and transaction number are set only after the amounts. IdValuta
            ' must be on the row before the test below reads it from the current record.
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = BPL_iii
            ' CALCOLATRICE FORMATTATA 14/04/2015
            On Error Resume Next
            ' DValuta and AValuta are cleared on every row. For IdValuta 1001 the local columns
            ' are then overwritten with the euro ones, so both pairs carry the same figures and
            ' the reporting amounts below are based on euro values.
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            With rrcd4
                ' Reporting amounts are the local columns times the rate, and TassoCambio stores
                ' the inverse. Example: importodepositi 200 at a rate of 0.5 gives Darerendiconto
                ' 100, AvereRendiconto 0 and TassoCambio 2. With a rate of 0, the Double division
                ' yields infinity rather than raising an error.
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                ' The stored ISO code is that of the reporting project's currency, from
                ' F_ValutaReport then F_ValutaIso, not that of PD_Val.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
            End With
            'CALCOLATRICE FORMATTATA 14/04/2015
            Cn_rcd1Update(rrcd4)
            ' The contact's badge is saved in N_Badge after the net row, and the contact row of
            ' the advance transaction uses this saved value instead of calling F_Badge again.
            N_Badge = F_Badge(PD_Contatto)

            ' With BPLC_Personalizza True, up to five charge rows are written, for indexes 0 to 4
            ' in order. Each row appears only when its BPLOneri box or its BPLOneriOng box is
            ' non-blank. With BPLC_Personalizza False, one IRPEF row is written instead.
            If BPLC_Personalizza = True Then

                '*************************************************** Oneri Locali   CORREZIONE 1 ******************************************************
                If Not IsNt(I_PD.BPLOneri0.Text) Or Not IsNt(I_PD.BPLOneriOng0.Text) Then
                    ' First charge row, on account BPLArrOneri(0). Compared with the net row, it
                    ' copies BPLRef_Nr, adds the resource number in NrResr and sets idContatto to
                    ' 0.
                    .AddNew()
                    .Fields("Definito").Value = 0
                    .Fields("Spunta").Value = 0
                    .Fields("Correzione").Value = 0
                    .Fields("ReportLocked").Value = 0
                    .Fields("EtsLocked").Value = 0

                    .Fields("IdValuta").Value = PD_Val
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = BPL_iii
                    .Fields("idprogettorendiconto").Value = PD_ProgR
                    .Fields("IdSedeAmm").Value = PD_SedeAmm
                    .Fields("IdSedeCompetenza").Value = PD_SedeCom
                    .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                    .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                    ' Every charge row uses the "Oneri Locali" text whatever Id_LinguaClient
                    ' holds, and keeps only the first 60 characters when the text is longer.
                    BPLDescrizione_Busta = "Oneri Locali " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text

                    If Len(BPLDescrizione_Busta) < 61 Then
                        .Fields("Description").Value = BPLDescrizione_Busta
                    Else
                        .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                    If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                        .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                    End If

                    If Not IsDBNull(I_PD.BLNrRes.Text) Then
                        .Fields("NrResr").Value = I_PD.BLNrRes.Text
                    End If

                    ' Quantita is set to 1 on this first charge row only; the other four charge
                    ' rows leave it untouched.
                    rrcd4.Fields("Quantita").Value = 1
                    ' The account comes from slot 0 of BPLArrOneri, and the group and project are
                    ' both looked up from it. A charge row therefore follows whatever account that
                    ' slot holds when the method runs.
                    .Fields("idconto").Value = BPLArrOneri(0)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                    ' With idContatto at 0 the charge row is not linked to the contact, but a
                    ' badge, when the account uses one, is still taken from PD_Contatto.
                    .Fields("idContatto").Value = 0
                    If F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = F_Badge(PD_Contatto)
                    End If

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0
                    '-------------------------------------------------
                    '
                    'Verifica se trattasi di valuta in Euro o Locale
                    '
                    '--------------------------------------------------
                    If PD_Val = 1001 Then
                        '--------------------------------------------------
                        ' Valuta   Euro
                        '--------------------------------------------------
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' Charge rows pick the euro branch only when PD_Val is exactly 1001.
                            ' "Debito" puts the sum of both boxes on the withdrawal side; any
                            ' other text puts it on the deposit side. Example: BPLOneri0 = 30 and
                            ' BPLOneriOng0 = 12.5 give europrelievi 42.5, and a blank box counts
                            ' as 0.
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + (BPLImportoOnere(I_PD.BPLOneri0.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng0.Text) + 0)

                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri0.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng0.Text) + 0)
                        End If
                    Else

                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' For any PD_Val other than 1001, the same sum goes into the local
                            ' column chosen by BPLCombo1. Cambio then fills both euro columns from
                            ' the local ones at the report date, as on the net row.
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + (BPLImportoOnere(I_PD.BPLOneri0.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng0.Text) + 0)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri0.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng0.Text) + 0)
                        End If

                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    End If

                    ' The same sign rule as on the net row then moves any negative charge, for
                    ' example from a negative figure in a box, to the opposite column.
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
                    'Ragione sul tasso di cambio della riga corrente

                    .Fields("IdProgettoAdmin").Value = 0
                    ' CALCOLATRICE FORMATTATA 14/04/2015

                    rrcd4.Fields("DValuta").Value = 0
                    ' The charge row gets IdProgettoAdmin 0. Here IdValuta was set near the top of
                    ' the row, so the 1001 mirroring that follows reads a value already in place.
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    With rrcd4
                        ' Reporting amounts use the local columns after the mirroring, with the
                        ' single rate read at the start. Example: a euro charge of 42.5 at a rate
                        ' of 2 gives 85 in Darerendiconto or AvereRendiconto, depending on the
                        ' side.
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                    End With
                    'CALCOLATRICE FORMATTATA 14/04/2015
                    Cn_rcd1Update(rrcd4)

                End If
                'FINE CORREZIONE 1
                '*************************************************** Oneri Locali   CORREZIONE 2 ******************************************************

                If Not IsNt(I_PD.BPLOneri1.Text) Or Not IsNt(I_PD.BPLOneriOng1.Text) Then
                    ' Second charge row, built like the first from BPLOneri1, BPLOneriOng1 and
                    ' slot 1 of BPLArrOneri. It shares the transaction number, dates and offices
                    ' of the rows above.
                    .AddNew()
                    .Fields("Definito").Value = 0
                    .Fields("Spunta").Value = 0
                    .Fields("Correzione").Value = 0
                    .Fields("ReportLocked").Value = 0
                    .Fields("EtsLocked").Value = 0

                    .Fields("IdValuta").Value = PD_Val
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = BPL_iii
                    .Fields("idprogettorendiconto").Value = PD_ProgR

                    .Fields("IdSedeAmm").Value = PD_SedeAmm
                    .Fields("IdSedeCompetenza").Value = PD_SedeCom
                    .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                    .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                    ' The description is rebuilt for this row in the shared BPLDescrizione_Busta
                    ' variable, which later rows overwrite.
                    BPLDescrizione_Busta = "Oneri Locali " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text

                    If Len(BPLDescrizione_Busta) < 61 Then
                        .Fields("Description").Value = BPLDescrizione_Busta

                    Else
                        .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                    If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                        .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                    End If

                    If Not IsDBNull(I_PD.BLNrRes.Text) Then
                        .Fields("NrResr").Value = I_PD.BLNrRes.Text
                    End If

                    ' The account comes from slot 1. Unlike the first charge row, Quantita is not
                    ' set here.
                    .Fields("idconto").Value = BPLArrOneri(1)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                    .Fields("idContatto").Value = 0

                    If F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = F_Badge(PD_Contatto)
                    End If

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0
                    '-------------------------------------------------
                    '
                    'Verifica se trattasi di valuta in Euro o Locale
                    '
                    '--------------------------------------------------
                    If PD_Val = 1001 Then
                        '--------------------------------------------------
                        ' Valuta   Euro
                        '--------------------------------------------------
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' Same side rule as the first charge row: "Debito" means withdrawal
                            ' and anything else means deposit, and only PD_Val 1001 writes euro
                            ' directly.
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + (BPLImportoOnere(I_PD.BPLOneri1.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng1.Text) + 0)

                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri1.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng1.Text) + 0)
                        End If
                    Else

                        If I_PD.BPLCombo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + (BPLImportoOnere(I_PD.BPLOneri1.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng1.Text) + 0)

                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri1.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng1.Text) + 0)

                        End If

                        ' Conversion of the local sum to euro uses BPLDcValuta and the report
                        ' date, with both columns converted so that the unused side becomes the
                        ' converted zero.
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    End If

                    ' Negative sums are moved to the opposite column here as well, before the
                    ' reporting amounts are worked out.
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
                    'Ragione sul tasso di cambio della riga corrente
                    .Fields("IdProgettoAdmin").Value = 0

                    ' CALCOLATRICE FORMATTATA 14/04/2015

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    ' For euro rows, the local columns copy the euro ones before the reporting
                    ' multiplication, as on every row of this method.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                    End With
                    'CALCOLATRICE FORMATTATA 14/04/2015
                    Cn_rcd1Update(rrcd4)
                End If
                'FINE CORREZIONE 2
                '*************************************************** Oneri Locali   CORREZIONE 3 ******************************************************

                If Not IsNt(I_PD.BPLOneri2.Text) Or Not IsNt(I_PD.BPLOneriOng2.Text) Then
                    ' Third charge row, from BPLOneri2, BPLOneriOng2 and slot 2 of BPLArrOneri. It
                    ' is written only when at least one of the two boxes is non-blank.
                    .AddNew()
                    .Fields("Definito").Value = 0
                    .Fields("Spunta").Value = 0
                    .Fields("Correzione").Value = 0
                    .Fields("ReportLocked").Value = 0
                    .Fields("EtsLocked").Value = 0

                    .Fields("IdValuta").Value = PD_Val
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = BPL_iii
                    .Fields("idprogettorendiconto").Value = PD_ProgR

                    .Fields("IdSedeAmm").Value = PD_SedeAmm
                    .Fields("IdSedeCompetenza").Value = PD_SedeCom
                    .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                    .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                    BPLDescrizione_Busta = "Oneri Locali " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text

                    If Len(BPLDescrizione_Busta) < 61 Then
                        .Fields("Description").Value = BPLDescrizione_Busta
                    Else
                        .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                    If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                        .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                    End If

                    If Not IsDBNull(I_PD.BLNrRes.Text) Then
                        .Fields("NrResr").Value = I_PD.BLNrRes.Text
                    End If

                    ' The account comes from slot 2. The group and project follow from that
                    ' account through Conto_Collegato and Progetto_Collegato.
                    .Fields("idconto").Value = BPLArrOneri(2)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                    .Fields("idContatto").Value = 0

                    If F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = F_Badge(PD_Contatto)
                    End If

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0
                    '-------------------------------------------------
                    '
                    'Verifica se trattasi di valuta in Euro o Locale
                    '
                    '--------------------------------------------------
                    If PD_Val = 1001 Then
                        '--------------------------------------------------
                        ' Valuta   Euro
                        '--------------------------------------------------
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' The sum of the two slot-2 boxes goes to the withdrawal side for
                            ' "Debito" and to the deposit side otherwise. BPLImportoOnere turns a
                            ' blank box into 0.
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + (BPLImportoOnere(I_PD.BPLOneri2.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng2.Text) + 0)

                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri2.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng2.Text) + 0)
                        End If
                    Else

                        If I_PD.BPLCombo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + (BPLImportoOnere(I_PD.BPLOneri2.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng2.Text) + 0)

                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri2.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng2.Text) + 0)

                        End If

                        ' Both euro columns are converted from the local ones, so a local deposit
                        ' of 80 leaves europrelievi at whatever Cambio returns for 0.
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)

                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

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
                    'Ragione sul tasso di cambio della riga corrente

                    .Fields("IdProgettoAdmin").Value = 0

                    ' CALCOLATRICE FORMATTATA 14/04/2015

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    ' The 1001 test reads the IdValuta set at the start of this charge row.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                    End With
                    'CALCOLATRICE FORMATTATA 14/04/2015
                    Cn_rcd1Update(rrcd4)
                End If
                'FINE CORREZIONE 3
                '*************************************************** Oneri Locali   CORREZIONE 4 ******************************************************

                If Not IsNt(I_PD.BPLOneri3.Text) Or Not IsNt(I_PD.BPLOneriOng3.Text) Then
                    ' Fourth charge row, from BPLOneri3, BPLOneriOng3 and slot 3 of BPLArrOneri.
                    ' It has the same header fields as the charge rows before it.
                    .AddNew()
                    .Fields("Definito").Value = 0
                    .Fields("Spunta").Value = 0
                    .Fields("Correzione").Value = 0
                    .Fields("ReportLocked").Value = 0
                    .Fields("EtsLocked").Value = 0

                    .Fields("IdValuta").Value = PD_Val
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = BPL_iii
                    .Fields("idprogettorendiconto").Value = PD_ProgR

                    .Fields("IdSedeAmm").Value = PD_SedeAmm
                    .Fields("IdSedeCompetenza").Value = PD_SedeCom
                    .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                    .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                    BPLDescrizione_Busta = "Oneri Locali " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text
                    If Len(BPLDescrizione_Busta) < 61 Then
                        .Fields("Description").Value = BPLDescrizione_Busta

                    Else
                        .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                    If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                        .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                    End If

                    If Not IsDBNull(I_PD.BLNrRes.Text) Then
                        .Fields("NrResr").Value = I_PD.BLNrRes.Text
                    End If
                    ' The account comes from slot 3 of BPLArrOneri. NrPr and NrResr are copied
                    ' just above, as on each charge row.
                    .Fields("idconto").Value = BPLArrOneri(3)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                    .Fields("idContatto").Value = 0

                    If F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = F_Badge(PD_Contatto)
                    End If

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0
                    '-------------------------------------------------
                    '
                    'Verifica se trattasi di valuta in Euro o Locale
                    '
                    '--------------------------------------------------
                    If PD_Val = 1001 Then
                        '--------------------------------------------------
                        ' Valuta   Euro
                        '--------------------------------------------------
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' The sum of the slot-3 boxes is booked by the same "Debito" rule.
                            ' Example: 0 plus 20 gives a 20 withdrawal in euro for "Debito" when
                            ' PD_Val is 1001.
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + (BPLImportoOnere(I_PD.BPLOneri3.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng3.Text) + 0)

                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri3.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng3.Text) + 0)
                        End If
                    Else

                        If I_PD.BPLCombo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + (BPLImportoOnere(I_PD.BPLOneri3.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng3.Text) + 0)

                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri3.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng3.Text) + 0)

                        End If

                        ' For other currencies the local sum is converted by Cambio into both euro
                        ' columns.
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)

                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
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
                    'Ragione sul tasso di cambio della riga corrente

                    .Fields("IdProgettoAdmin").Value = 0

                    ' CALCOLATRICE FORMATTATA 14/04/2015

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    ' The local columns mirror the euro ones only for IdValuta 1001. Other
                    ' currencies keep their local figures for the reporting step.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                    End With
                    'CALCOLATRICE FORMATTATA 14/04/2015
                    Cn_rcd1Update(rrcd4)
                End If
                'FINE CORREZIONE 4
                '*************************************************** Oneri Locali   CORREZIONE 5 ******************************************************

                If Not IsNt(I_PD.BPLOneri4.Text) Or Not IsNt(I_PD.BPLOneriOng4.Text) Then
                    ' Fifth and last charge row, from BPLOneri4, BPLOneriOng4 and slot 4 of
                    ' BPLArrOneri. This makes five possible charge rows in all, indexes 0 to 4.
                    .AddNew()
                    .Fields("Definito").Value = 0
                    .Fields("Spunta").Value = 0
                    .Fields("Correzione").Value = 0
                    .Fields("ReportLocked").Value = 0
                    .Fields("EtsLocked").Value = 0

                    .Fields("IdValuta").Value = PD_Val
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = BPL_iii
                    .Fields("idprogettorendiconto").Value = PD_ProgR

                    .Fields("IdSedeAmm").Value = PD_SedeAmm
                    .Fields("IdSedeCompetenza").Value = PD_SedeCom
                    .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                    .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                    BPLDescrizione_Busta = "Oneri Locali " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text

                    If Len(BPLDescrizione_Busta) < 61 Then
                        .Fields("Description").Value = BPLDescrizione_Busta
                    Else
                        .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                    If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                        .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                    End If

                    If Not IsDBNull(I_PD.BLNrRes.Text) Then
                        .Fields("NrResr").Value = I_PD.BLNrRes.Text
                    End If

                    ' The account comes from slot 4. The group and project lookups follow from
                    ' that account as on the earlier charge rows.
                    .Fields("idconto").Value = BPLArrOneri(4)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                    .Fields("idContatto").Value = 0

                    If F_UsaBadge(.Fields("idconto").Value) Then
                        .Fields("Badge").Value = F_Badge(PD_Contatto)
                    End If

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0
                    '-------------------------------------------------
                    '
                    'Verifica se trattasi di valuta in Euro o Locale
                    '
                    '--------------------------------------------------
                    If PD_Val = 1001 Then
                        '--------------------------------------------------
                        ' Valuta   Euro
                        '--------------------------------------------------
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' The slot-4 sum follows the same side rule and blank-as-zero handling
                            ' as the other charge rows.
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + (BPLImportoOnere(I_PD.BPLOneri4.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng4.Text) + 0)

                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri4.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng4.Text) + 0)
                        End If
                    Else

                        If I_PD.BPLCombo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + (BPLImportoOnere(I_PD.BPLOneri4.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng4.Text) + 0)

                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + (BPLImportoOnere(I_PD.BPLOneri4.Text) + 0) + (BPLImportoOnere(I_PD.BPLOneriOng4.Text) + 0)

                        End If

                        ' Conversion to euro for non-1001 currencies, as on the other charge rows.
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)

                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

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
                    'Ragione sul tasso di cambio della riga corrente
                    .Fields("IdProgettoAdmin").Value = 0

                    ' CALCOLATRICE FORMATTATA 14/04/2015

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                        ' IsoValuta again comes from the reporting project, so every row of the
                        ' transaction carries the same code.
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                    End With
                    'CALCOLATRICE FORMATTATA 14/04/2015
                    Cn_rcd1Update(rrcd4)
                End If
                'FINE CORREZIONE 5
            Else
                ' Without customisation, the IRPEF row is the only row between the net row and the
                ' gross row. It is written only when IsNt does not report S_IrpefLorda as empty.
                If Not IsNt(S_IrpefLorda) Then
                    .AddNew()
                    .Fields("Definito").Value = 0
                    .Fields("Spunta").Value = 0
                    .Fields("Correzione").Value = 0
                    .Fields("ReportLocked").Value = 0
                    .Fields("EtsLocked").Value = 0
                    .Fields("IdSedeAmm").Value = PD_SedeAmm
                    .Fields("IdSedeCompetenza").Value = PD_SedeCom
                    ' The IRPEF row gets the fixed project 10000001 and no badge check. Unlike the
                    ' charge rows, its amount comes from BPLIrpefLorda and not from the charge
                    ' boxes.
                    .Fields("idprogetto").Value = 10000001
                    .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                    .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text

                    BPLDescrizione_Busta = "Oneri Locali " & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text

                    If Len(BPLDescrizione_Busta) < 61 Then
                        .Fields("Description").Value = BPLDescrizione_Busta
                    Else
                        .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
                    End If
                    ' Ref_Nr stays empty on the IRPEF row, but NrPr and NrResr are copied as on
                    ' the charge rows.
                    .Fields("Ref_Nr").Value = ""
                    If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                        .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                    End If

                    If Not IsDBNull(I_PD.BLNrRes.Text) Then
                        .Fields("NrResr").Value = I_PD.BLNrRes.Text
                    End If
                    ' The account is PD_CIrpef. Its group goes through Savap, a Double, before it
                    ' is stored in IdGruppo.
                    .Fields("idconto").Value = PD_CIrpef
                    Savap = Conto_Collegato(.Fields("idconto").Value)
                    .Fields("IdGruppo").Value = Savap

                    .Fields("idContatto").Value = 0
                    .Fields("DataReport").Value = I_PD.BPLDataReport.Text
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0
                    '-------------------------------------------------
                    '
                    'Verifica se trattasi di valuta in Euro o Locale
                    '
                    '--------------------------------------------------
                    If PD_Val = 1001 Then
                        '--------------------------------------------------
                        ' Valuta  Euro
                        '--------------------------------------------------
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' Same side rule as the charge rows: "Debito" gives a withdrawal and
                            ' anything else a deposit. Only PD_Val 1001 writes the euro columns
                            ' directly.
                            .Fields("europrelievi").Value = S_IrpefLorda
                        Else
                            .Fields("eurodepositi").Value = S_IrpefLorda
                        End If
                    Else
                        If I_PD.BPLCombo1.Text = "Debito" Then
                            ' For other currencies the tax goes into a local column, and Cambio
                            ' then fills both euro columns from it.
                            .Fields("importoprelievi").Value = S_IrpefLorda
                        Else
                            .Fields("importodepositi").Value = S_IrpefLorda
                        End If

                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)

                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

                    End If

                    ' A negative tax amount is moved to the opposite side as a positive, following
                    ' the same order of checks as on the other rows.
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
                    'Ragione sul tasso di cambio della riga corrente
                    .Fields("IdValuta").Value = PD_Val
                    ' On this row, currency, office, number and reporting project are all written
                    ' after the amounts, but still before the IdValuta test that depends on them.
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = BPL_iii
                    .Fields("idprogettorendiconto").Value = PD_ProgR

                    .Fields("IdProgettoAdmin").Value = 0
                    ' CALCOLATRICE FORMATTATA 14/04/2015

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                    End With
                    'CALCOLATRICE FORMATTATA 14/04/2015

                    Cn_rcd1Update(rrcd4)
                End If
            End If

            ' When IsNt reports Eurodepositi as empty, the gross row is skipped and execution
            ' jumps to Fine. Rows already added stay, and the closing steps still run.
            If Not IsNumeric(Eurodepositi) Or IsNt(Eurodepositi) Then GoTo Fine

            ' Gross-salary row on account PD_ContoCp. It is the counter entry to the net row and
            ' to the charge or IRPEF rows.
            .AddNew()

            'Stipendi lordi
            .Fields("idContatto").Value = 0
            .Fields("Definito").Value = 0
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("ReportLocked").Value = 0
            .Fields("EtsLocked").Value = 0
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdSedeCompetenza").Value = PD_SedeCom

            .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
            .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
            .Fields("DataReport").Value = I_PD.BPLDataReport.Text
            ' This row's description is the free text in BPLCampoDes, cut to 60 characters. No
            ' contact name or date is added.
            BPLDescrizione_Busta = I_PD.BPLCampoDes.Text
            If Len(BPLDescrizione_Busta) < 61 Then
                .Fields("Description").Value = BPLDescrizione_Busta
            Else
                .Fields("Description").Value = Mid(BPLDescrizione_Busta, 1, 60)
            End If

            .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
            If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                .Fields("NrPr").Value = I_PD.BPLNrPr.Text
            End If

            If Not IsDBNull(I_PD.BLNrRes.Text) Then
                .Fields("NrResr").Value = I_PD.BLNrRes.Text
            End If
            .Fields("idconto").Value = PD_ContoCp
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            ' The project comes from the PD_ContoCp account through Progetto_Collegato, not from
            ' the fixed 10000001 used on the net row.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            '-------------------------------------------------
            '
            'Verifica se trattasi di valuta in Euro o Locale
            '
            '--------------------------------------------------
            If PD_Val = 1001 Then
                '--------------------------------------------------
                ' Valuta  Euro
                '--------------------------------------------------
                If I_PD.BPLCombo1.Text = "Debito" Then
                    ' Sides are reversed compared with the net and charge rows: "Debito" puts
                    ' Eurodepositi on the deposit side and anything else on the withdrawal side.
                    ' Example: "Credito" in euro with a gross of 1070 gives europrelievi 1070,
                    ' while the net row got eurodepositi.
                    .Fields("eurodepositi").Value = Eurodepositi

                Else
                    .Fields("europrelievi").Value = Eurodepositi
                End If
            Else

                If I_PD.BPLCombo1.Text = "Debito" Then
                    ' For currencies other than 1001, the gross amount goes into the local column
                    ' on the reversed side. Cambio then converts deposits first and withdrawals
                    ' second.
                    .Fields("importodepositi").Value = Eurodepositi
                Else
                    .Fields("importoprelievi").Value = Eurodepositi
                End If

                .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

                .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)

            End If

            ' The sign checks again move any negative figure across, so a negative gross ends up
            ' on the same side as the net row.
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
            'Ragione sul tasso di cambio della riga corrente

            .Fields("IdValuta").Value = PD_Val
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = BPL_iii
            .Fields("idprogettorendiconto").Value = PD_ProgR

            '-----------------------------
            ' CALCOLATRICE FORMATTATA 14/04/2015

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' The gross row mirrors its euro columns into the local ones when IdValuta is 1001, so
            ' that its reporting amounts use the same base as the other rows.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
            End With
            'CALCOLATRICE FORMATTATA 14/04/2015
            '--------------------

            Cn_rcd1Update(rrcd4)
' Fine is reached by falling through or by the jump above. rrcd0 and rrcd4 are both closed here,
' which ends the salary transaction's recordset.
Fine:
            rrcd0.Close()

            .Close()
        End With

        ' The salary transaction's number is shown on the form and then passed, with
        ' Id_SedeGlobale, to the check and the two update routines that follow.
        I_PD.BPLNumeroTransazione.Text = BPL_iii
        CheckDifferenceNTransazione(BPL_iii, Id_SedeGlobale)

        P_AggiornaLoco(BPL_iii, Id_SedeGlobale)

        P_AggiornaNrPr(BPL_iii, Id_SedeGlobale)

        '-----------------------ACCONTI---------------------------------------------

        If IsNt(I_PD.BPLAcconti.Text) And IsNt(PD_ContoBanca) And IsNt(I_PD.BPLAdvance.Text) Then
            ' When the payment amount, bank account and advance amount are all reported empty by
            ' IsNt, Close_rrcd runs and the method ends after the salary transaction alone.
            Call Close_rrcd()
            Exit Sub
        End If

        ' Payment section: a separate transaction with its own number, shown in BPLN_Pagamento. It
        ' holds two rows of the same BPLAcconti amount on opposite sides, one on the bank account
        ' and one on the contact's account.
        If Not IsNt(I_PD.BPLAcconti.Text) Then
            AggiornaProgressivoPrimaNota(BPL_iii)

            I_PD.BPLN_Pagamento.Text = BPL_iii
            With rrcd4
                ' rrcd4 was closed at Fine, so it is opened again with the TblOutput query before
                ' AddNew.
                .Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                .AddNew()
                .Fields("Definito").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("ReportLocked").Value = 0
                .Fields("EtsLocked").Value = 0
                .Fields("IdSedeAmm").Value = PD_SedeAmm
                .Fields("IdSedeCompetenza").Value = PD_SedeCom
                .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text

                ' The description is "Pag." followed by the contact name and report date, cut to
                ' 60 characters when longer.
                If Len("Pag." & PD_CollaboratoreL & "  " & I_PD.BPLDataReport.Text) < 61 Then
                    .Fields("Description").Value = "Pag." & PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text
                Else
                    .Fields("Description").Value = Mid("Pag." & PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text, 1, 60)

                End If
                .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                    .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                End If

                .Fields("idContatto").Value = 0

                ' The first payment row goes to PD_ContoBanca with the fixed project 10000001.
                .Fields("idconto").Value = PD_ContoBanca
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                .Fields("idprogetto").Value = 10000001
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = F_Badge(PD_Contatto)
                End If

                .Fields("DataReport").Value = I_PD.BPLDataReport.Text
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                '-------------------------------------------------
                '
                'Verifica se trattasi di valuta in Euro o Locale
                '
                '--------------------------------------------------
                If PD_Val > 1001 Then
                    '--------------------------------------------------
                    ' Valuta Locale
                    '--------------------------------------------------
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        ' The BPLAcconti text is assigned directly to the amount field. On this
                        ' bank row, "Credito" means deposit and anything else means withdrawal.
                        .Fields("importodepositi").Value = I_PD.BPLAcconti.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("importodepositi").Value = 0
                        ' For any text other than "Credito", the payment is booked as a local
                        ' withdrawal on the bank account and then converted by Cambio.
                        .Fields("importoprelievi").Value = I_PD.BPLAcconti.Text

                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    End If

                    .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                Else
                    ' When PD_Val is 1001 or less, the payment goes into the euro columns only.
                    ' The local columns are filled by the 1001 mirroring further down.
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = I_PD.BPLAcconti.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0

                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = I_PD.BPLAcconti.Text

                    End If
                End If

                ' Negative payments switch columns here, the same way as on the salary rows.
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
                'Ragione sul tasso di cambio della riga corrente
                .Fields("IdValuta").Value = PD_Val
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = BPL_iii

                .Fields("idprogettorendiconto").Value = PD_ProgR

                '-----------------------------
                ' CALCOLATRICE FORMATTATA 14/04/2015

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                ' Mirroring and reporting amounts follow the salary rows and reuse the rate read
                ' at the start of the method.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                End With
                'CALCOLATRICE FORMATTATA 14/04/2015
                '--------------------

                Cn_rcd1Update(rrcd4)

                ' Second payment row, on the contact's account from IdContoRiLeggi. It mirrors the
                ' bank row. Example: BPLAcconti 300 with "Credito" gives the bank row a deposit of
                ' 300 and this row a withdrawal of 300.
                .AddNew()
                .Fields("idContatto").Value = 0
                .Fields("Definito").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("ReportLocked").Value = 0
                .Fields("EtsLocked").Value = 0
                .Fields("IdSedeAmm").Value = PD_SedeAmm
                .Fields("IdSedeCompetenza").Value = PD_SedeCom

                .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                If Len("Pag." & PD_CollaboratoreL & " " & I_PD.BPLDatabusta.Text) < 61 Then
                    .Fields("Description").Value = "Pag." & PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text
                Else
                    .Fields("Description").Value = Mid("Pag." & PD_CollaboratoreL & " " & I_PD.BPLDataReport.Text, 1, 60)
                End If

                ' Ref_Nr stays empty on the contact row, while the bank row copied BPLRef_Nr.
                .Fields("Ref_Nr").Value = ""
                If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                    .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                End If
                .Fields("idContatto").Value = PD_Contatto

                ' The account and group are looked up from the contact just assigned, in the same
                ' order as on the net row.
                .Fields("idconto").Value = IdContoRiLeggi(.Fields("idContatto").Value)
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                ' This row also gets the fixed project 10000001, and its badge comes from the
                ' contact when the account uses one.
                .Fields("idprogetto").Value = 10000001

                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = F_Badge(PD_Contatto)
                End If

                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                '-------------------------------------------------
                '
                'Verifica se trattasi di valuta in Euro o Locale
                '
                '--------------------------------------------------
                If PD_Val > 1001 Then
                    '--------------------------------------------------
                    ' Valuta Locale
                    '--------------------------------------------------
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        ' Local currency: "Credito" puts the payment on the withdrawal side of
                        ' this row, opposite to the bank row, before Cambio converts it.
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = I_PD.BPLAcconti.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        ' Any other text puts the payment on the deposit side, again the reverse
                        ' of the bank row.
                        .Fields("importodepositi").Value = I_PD.BPLAcconti.Text
                        .Fields("importoprelievi").Value = 0

                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    End If

                Else
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = 0
                        ' Euro path: "Credito" gives a euro withdrawal here, balancing the euro
                        ' deposit on the bank row.
                        .Fields("europrelievi").Value = I_PD.BPLAcconti.Text

                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0
                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0

                        .Fields("eurodepositi").Value = I_PD.BPLAcconti.Text
                        .Fields("europrelievi").Value = 0

                    End If

                End If

                ' The sign normalisation keeps each column non-negative on the contact row as
                ' well.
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

                'Ragione sul tasso di cambio della riga corrente

                .Fields("IdValuta").Value = PD_Val
                .Fields("idsede").Value = Id_SedeGlobale

                .Fields("numerotransazione").Value = BPL_iii

                .Fields("idprogettorendiconto").Value = PD_ProgR

                '-----------------------------
                ' CALCOLATRICE FORMATTATA 14/04/2015
                On Error Resume Next

                ' The On Error Resume Next above only restates the handler that has been active
                ' since the rate lookup.
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                With rrcd4

                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                End With
                'CALCOLATRICE FORMATTATA 14/04/2015
                '--------------------

                Cn_rcd1Update(rrcd4)
            End With

            ' After the payment pair, Close_rrcd releases the recordsets, and the location and
            ' protocol-number updates run for the payment's number. CheckDifferenceNTransazione is
            ' called only for the salary transaction.
            Call Close_rrcd()
            P_AggiornaLoco(BPL_iii, Id_SedeGlobale)
            P_AggiornaNrPr(BPL_iii, Id_SedeGlobale)

        End If

        '-----------------------ANTICIPI---------------------------------------------

        If Not IsNt(I_PD.BPLAdvance.Text) And Not IsNt(F_AnticipiEspatriati()) Then
            ' Advance section, run only when BPLAdvance is filled and F_AnticipiEspatriati returns
            ' an account. It takes another number, shown in BPLN_Advance, and writes an
            ' advance-account row and a contact row.
            AggiornaProgressivoPrimaNota(BPL_iii)
            I_PD.BPLN_Advance.Text = BPL_iii
            With rrcd4
                ' rrcd4 is opened again with TblOutput, as in the payment section.
                .Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                .AddNew()
                .Fields("Definito").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("ReportLocked").Value = 0
                .Fields("EtsLocked").Value = 0
                .Fields("IdSedeAmm").Value = PD_SedeAmm
                .Fields("IdSedeCompetenza").Value = PD_SedeCom

                .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text

                ' Advance descriptions add the BPLCampoDes text after the contact name, not the
                ' report date, and are cut to 60 characters.
                If Len("Advance " & PD_CollaboratoreL & "  " & I_PD.BPLCampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Advance " & PD_CollaboratoreL & " " & I_PD.BPLCampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Advance " & PD_CollaboratoreL & " " & I_PD.BPLCampoDes.Text, 1, 60)

                End If

                .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                    .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                End If

                ' The advance account is F_AnticipiEspatriati(), called again here after the check
                ' above. The group is looked up from it, and the project is the fixed 10000001.
                .Fields("idconto").Value = F_AnticipiEspatriati()
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                .Fields("idprogetto").Value = 10000001
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = F_Badge(PD_Contatto)
                End If

                .Fields("DataReport").Value = I_PD.BPLDataReport.Text
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                '-------------------------------------------------
                '
                'Verifica se trattasi di valuta in Euro o Locale
                '
                '--------------------------------------------------
                If PD_Val > 1001 Then
                    '--------------------------------------------------
                    ' Valuta Locale
                    '--------------------------------------------------
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        ' On the advance-account row, "Credito" puts the BPLAdvance amount on the
                        ' deposit side and anything else on the withdrawal side. Local amounts are
                        ' converted by Cambio.
                        .Fields("importodepositi").Value = I_PD.BPLAdvance.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = I_PD.BPLAdvance.Text
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

                    End If

                    .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                Else
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        ' When PD_Val is 1001 or less, the advance goes straight into the euro
                        ' columns, on the same sides as for local currency.
                        .Fields("eurodepositi").Value = I_PD.BPLAdvance.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0

                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = I_PD.BPLAdvance.Text

                    End If
                End If

                ' Negative advances move to the opposite column, as on every other row.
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

                'Ragione sul tasso di cambio della riga corrente
                .Fields("IdValuta").Value = PD_Val
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = BPL_iii
                .Fields("idprogettorendiconto").Value = PD_ProgR

                '-----------------------------
                ' CALCOLATRICE FORMATTATA 14/04/2015

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                ' The usual mirroring for IdValuta 1001, followed by the reporting amounts with
                ' the method's single rate.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                End With
                'CALCOLATRICE FORMATTATA 14/04/2015
                '--------------------
                Cn_rcd1Update(rrcd4)

                ' Contact row of the advance, on the account from IdContoRiLeggi. It takes the
                ' side opposite to the advance-account row, so the two rows balance.
                .AddNew()
                .Fields("Definito").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("ReportLocked").Value = 0
                .Fields("EtsLocked").Value = 0
                .Fields("IdSedeAmm").Value = PD_SedeAmm
                .Fields("IdSedeCompetenza").Value = PD_SedeCom
                .Fields("idprogetto").Value = 10000001
                .Fields("dataTransazione").Value = I_PD.BPLDatabusta.Text
                .Fields("dataFattura").Value = I_PD.BPLDatabusta.Text
                .Fields("DataReport").Value = I_PD.BPLDataReport.Text

                ' Description "Pag." with the contact name and BPLCampoDes, cut to 60 characters.
                If Len("Pag." & PD_CollaboratoreL & " " & I_PD.BPLCampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag." & PD_CollaboratoreL & " " & I_PD.BPLCampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag." & PD_CollaboratoreL & " " & I_PD.BPLCampoDes.Text, 1, 60)

                End If
                .Fields("Ref_Nr").Value = I_PD.BPLRef_Nr.Text
                If Not IsDBNull(I_PD.BPLNrPr.Text) Then
                    .Fields("NrPr").Value = I_PD.BPLNrPr.Text
                End If

                .Fields("idContatto").Value = PD_Contatto

                .Fields("idconto").Value = IdContoRiLeggi(.Fields("idContatto").Value)
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                If F_UsaBadge(.Fields("idconto").Value) Then
                    ' The badge here is N_Badge, saved after the net row, rather than a new
                    ' F_Badge call.
                    .Fields("Badge").Value = N_Badge
                End If

                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                '-------------------------------------------------
                '
                'Verifica se trattasi di valuta in Euro o Locale
                '
                '--------------------------------------------------
                If PD_Val > 1001 Then
                    '--------------------------------------------------
                    ' Valuta Locale
                    '--------------------------------------------------
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        .Fields("importodepositi").Value = 0
                        ' Local currency: "Credito" puts the advance on this row's withdrawal
                        ' side, the reverse of the advance-account row.
                        .Fields("importoprelievi").Value = I_PD.BPLAdvance.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)
                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("importodepositi").Value = I_PD.BPLAdvance.Text
                        .Fields("importoprelievi").Value = 0

                        .Fields("europrelievi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importoprelievi").Value, I_PD.BPLDataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(I_PD.BPLDcValuta.Text, .Fields("importodepositi").Value, I_PD.BPLDataReport.Text)

                    End If
                Else
                    If I_PD.BPLCombo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = 0
                        ' Euro: "Credito" gives a euro withdrawal here and anything else a euro
                        ' deposit, again the reverse of the advance-account row.
                        .Fields("europrelievi").Value = I_PD.BPLAdvance.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0

                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = I_PD.BPLAdvance.Text
                        .Fields("europrelievi").Value = 0

                    End If
                End If

                ' Sign normalisation for the contact row before its reporting amounts are worked
                ' out.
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

                'Ragione sul tasso di cambio della riga corrente
                .Fields("IdValuta").Value = PD_Val
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = BPL_iii
                .Fields("idprogettorendiconto").Value = PD_ProgR

                '-----------------------------
                ' CALCOLATRICE FORMATTATA 14/04/2015
                On Error Resume Next

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                ' The 1001 mirroring reads the IdValuta set just above on this row.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0

                With rrcd4

                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * BPL_Tasso_Rendiconto
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * BPL_Tasso_Rendiconto
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / BPL_Tasso_Rendiconto
                End With
                'CALCOLATRICE FORMATTATA 14/04/2015
                '--------------------

                Cn_rcd1Update(rrcd4)
            End With

            ' rrcd4 is closed directly here, and the location and protocol-number updates then run
            ' for the advance's number.
            rrcd4.Close()
            P_AggiornaLoco(BPL_iii, Id_SedeGlobale)
            P_AggiornaNrPr(BPL_iii, Id_SedeGlobale)

        End If

' Common exit after the optional sections. Close_rrcd runs once more before the method returns.
Fine2:
        Call Close_rrcd()
        Exit Sub
        Resume Fine2

    End Sub

    ''' <summary>
    ''' Turns one charge box into a number for the charge rows. Text that IsNt reports as empty
    ''' gives 0; anything else goes through CDbl. A non-numeric text makes CDbl raise an error that
    ''' this function does not catch, so the error reaches the calling statement.
    ''' </summary>
    Private Function BPLImportoOnere(ByVal testo As String) As Double
        If IsNt(testo) Then Return 0
        Return CDbl(testo)
    End Function
End Module
