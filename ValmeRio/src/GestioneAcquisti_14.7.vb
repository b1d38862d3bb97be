' Posts a purchase from the form's fields as double-entry rows in the PartitaDoppia table through
' ADODB recordsets, then posts up to two follow-up payment transactions. RegistraAcquisto first
' resolves the contact, the project and the sede, then takes a transaction number. It writes a
' credit to the contact's account, balanced by a debit to the cost account and an optional second
' debit. Every row follows the same recipe: amounts in the transaction currency and in the
' eurodepositi/europrelievi columns, negative amounts flipped into the opposite column, and
' report-currency values from F_TassoRendiconto. After each transaction it runs P_AggiornaLoco,
' P_AggiornaNrPr and AggiornaScadenziari with the number just used. State is shared with the rest
' of the class: rrcd4, rrcd0, cn, TblOutput, iii and the C_ and Cd_ fields are read here and are
' not declared in the method.
Imports ADODB

Partial Class GestioneAcquisti_14
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Posts one purchase and its optional payments from the form's current values, and returns
    ''' without writing when NumeroTransazione holds -1. Rows of one transaction share the number in
    ''' iii. The invoice takes one number and each payment block draws a fresh one, so up to three
    ''' transactions can be written per call. Once the handler is armed, a runtime error shows a
    ''' message and jumps to the cleanup at Errore, and rows already saved stay in place.
    ''' </summary>
    Private Sub RegistraAcquisto()
        Dim Stringa As String
        Dim A_Iva As Double, Aliquota As Double
        Dim TotaleAvere, TotDare1 As Double

        Dim Totdare2 As Double

        Dim TotaleNetto As Double
        Dim TotaleImponibile As Double

        Dim TotaleImposta As Double
        Dim Bollo As Decimal
        Bollo = 0

        ' CDbl raises on empty or non-numeric text, and no On Error handler is active yet. Such
        ' input stops the method before anything is written, and the exception goes to the caller.
        TotaleNetto = CDbl(EmolumentoNetto.Text) + CDbl(0)
        TotaleAvere = 0
        TotaleImposta = 0
        Aliquota = 0
        TotaleImponibile = 0

        Totdare2 = 0


        Totdare1 = 0

        ' The amount credited to the contact is the deposit plus the extra deposit when it has an
        ' account, which balances the debit rows posted below. For example, Eurodepositi 100 and
        ' Acconti2 20 give 120.
        TotaleNetto = CDbl(Eurodepositi.Text) + CDbl(0)
        ' The same two conditions guard the third row written after the Acquisti label. The credit
        ' therefore includes Acconti2 exactly when a matching debit row for it is posted.
        If Not IsNt(Acconti2.Text) And Not IsNt(C_contoCp2) Then TotaleNetto = TotaleNetto + CDbl(Acconti2.Text)

        'Trattamento registrazione emolumento netto
        A_Iva = CDbl(Eurodepositi.Text) + CDbl(0)
        ' An empty transaction number lets posting go ahead, and -1 aborts without writing. Any
        ' other number also goes ahead and is replaced by a newly taken one: "-1" exits here,
        ' while "57" continues and the field later shows the new number.
        If IsNt(NumeroTransazione.Text) Then
        Else

            'registriamo la scrittura
            If CDbl(NumeroTransazione.Text) = -1 Then Exit Sub
        End If


        ' Loads the contact's name and type into the class fields collaboratore and
        ' TipoCollaboratore. C_Contatto is appended to the SQL text as it stands, so it must be a
        ' numeric id. With no handler armed yet, a failing query or a contact that is not found
        ' raises to the caller.
        TblInput = "select * from contatti where idcontatto = "
        TblInput = TblInput & C_Contatto
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        collaboratore = rrcd0.Fields("nomesocietà").Value
        TipoCollaboratore = rrcd0.Fields("Idtipoanagrafica").Value
        rrcd0.Close()

        'ASSEGNO  IDPROGETTO E SEDE COMPETENZA
        If Not IsNt(Cd_Progetto) And Cd_Progetto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(Cd_Progetto)
        Else
            Cd_Progetto = 10000001
            ' Id_Progetto is aligned with the reset project so other code reading it sees the same
            ' value.
            Id_Progetto = Cd_Progetto

            If IsNt(C_SedeCompetenza) Then
                C_SedeCompetenza = Id_SedeGlobale
            End If
        End If


        ' Last fallback when the sede is still empty, as when Sede_progetto returned nothing or
        ' Id_SedeGlobale was empty. It asks Sede_progetto for whatever project Cd_Progetto holds
        ' now.
        If IsNt(C_SedeCompetenza) Then
            C_SedeCompetenza = Sede_progetto(Cd_Progetto)
        End If
        ' iii is stamped into NumeroTransazione on every invoice row below and passed to the three
        ' refresh calls after them, so it has to be taken before the first AddNew.
        AggiornaProgressivoPrimaNota(iii)
        NumeroTransazione.Text = iii
500:
        ' From here, any runtime error shows its message and resumes at Errore, which runs
        ' Close_rrcd and AggiornaScadenziari. Rows already saved with Cn_rcd1Update are not
        ' removed, and the blocks not yet reached are skipped.
        On Error GoTo GestioneErrore
        ' The filter on idtransazione 0 opens a keyset, pessimistically locked recordset used only
        ' to append rows; whatever it returns is not read. rrcd4 stays open for all invoice rows
        ' and is closed at the end of the With block.
        TblOutput = "select * from PartitaDoppia where idtransazione=0"
        ' Row 1 is the credit of TotaleNetto to the contact's account C_Conto, tagged with
        ' C_Contatto. Its idprogetto is fixed at 10000001, while idprogettorendiconto carries the
        ' resolved project that selects the report-currency rate.
        With rrcd4
            .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            .AddNew()
            .Fields("Correzione").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("idprogetto").Value = 10000001
            .Fields("dataTransazione").Value = DataAcquisti.Text
            .Fields("datafattura").Value = DataAcquisti.Text
            ' Description is capped at 60 characters: text of 60 or fewer is stored whole, and 61
            ' or more is cut by Mid to its first 60.
            If Len(CampoDes.Text) < 61 Then
                .Fields("Description").Value = CampoDes.Text
            Else
                .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
            End If
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            If Not IsDBNull(NrPr.Text) Then
                .Fields("NrPr").Value = NrPr.Text
            End If
            .Fields("idconto").Value = C_Conto
            ' Badge is written only for accounts where F_UsaBadge is true; on other rows the field
            ' is left untouched.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_Badge
            End If
            ' IdGruppo is derived from the account through Conto_Collegato, so it must come after
            ' idconto is assigned.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = C_Contatto
            .Fields("DataReport").Value = Me.DataReport.Text
            ' All four amount columns are zeroed first, so the branch below only sets the ones
            ' that apply.
            .Fields("ImportoDepositi").Value = 0
            .Fields("ImportoPrelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' Codes above 1001 keep the original amount in ImportoPrelievi and convert it with
            ' Cambio, using the currency in DataCombo4 and the report date. Code 1001 or lower
            ' writes TotaleNetto straight into europrelievi, and for 1001 ImportoPrelievi is
            ' copied from it further down.
            If C_Valuta > 1001 Then
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = TotaleNetto
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = Cambio(DataCombo4.Text, .Fields("ImportoPrelievi").Value, Me.DataReport.Text)
            Else
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = TotaleNetto
            End If
            ' These four checks move a negative amount to the opposite column as a positive one,
            ' so every column ends non-negative. For example, europrelievi -50 becomes
            ' eurodepositi 50 and europrelievi 0. The next check then sees 50 and does nothing, so
            ' each pair flips at most once.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("ImportoPrelievi").Value < 0 Then
                .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                .Fields("ImportoPrelievi").Value = 0
            End If
            If .Fields("ImportoDepositi").Value < 0 Then
                .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                .Fields("ImportoDepositi").Value = 0
            End If
            ' IdValuta must be set here because the 1001 test and the rate lookups below read it
            ' back from the record.
            .Fields("IdValuta").Value = C_Valuta
            .Fields("NumeroTransazione").Value = iii
            .Fields("idprogettorendiconto").Value = Cd_Progetto

            On Error GoTo GestioneErrore
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' For code 1001, the original-currency columns are overwritten with the euro-column
            ' values after the sign flips, so both pairs agree.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Multiplying by 0 gives 0 for any amount, so DValuta and AValuta always stay 0, the
            ' same as the assignments just above.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
            With rrcd4
                ' The report amounts are the original amounts times the rate F_TassoRendiconto
                ' returns for the row's currency, report date and project, and TassoCambio stores
                ' the inverse. ImportoPrelievi 200 at rate 0.5 gives AvereRendiconto 100 and
                ' TassoCambio 2. All three inputs are read from the record, so they must be set
                ' before this block.
                .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            ' Cn_rcd1Update saves the pending row, and it has to run before the next AddNew starts
            ' another one.
            Cn_rcd1Update(rrcd4)

            ' An empty or non-numeric deposit skips the debit row and goes straight to the
            ' optional third row.
            If Not IsNumeric(Eurodepositi.Text) Or IsNt(Eurodepositi.Text) Then GoTo Acquisti
            ' Row 2 is the debit of Eurodepositi to the cost account Cd_conto, with no contact.
            ' Its project comes from the account through Progetto_Collegato, and the purchase date
            ' is appended to the description after two spaces.
            .AddNew()
            .Fields("Correzione").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("dataTransazione").Value = DataAcquisti.Text
            .Fields("datafattura").Value = DataAcquisti.Text
            ' The 60-character cap applies to the joined text. A 55-character description plus two
            ' spaces and a 10-character date makes 67 characters, so only the first three
            ' characters of the date are kept.
            Stringa = CampoDes.Text & "  " & DataAcquisti.Text
            If Len(Stringa) < 61 Then
                .Fields("Description").Value = Stringa
            Else
                .Fields("Description").Value = Mid(Stringa, 1, 60)
            End If
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("idconto").Value = Cd_conto
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_Badge
            End If
            If Not IsDBNull(NrPr.Text) Then
                .Fields("NrPr").Value = NrPr.Text
            End If
            ' IdProgettoAdmin is set to 0 on the account-side rows; the contact rows leave it
            ' unassigned.
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("DataReport").Value = Me.DataReport.Text
            .Fields("ImportoDepositi").Value = 0
            .Fields("ImportoPrelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            ' Code 1001 puts the typed amount in both columns. Any other code, including those
            ' below 1001, keeps it in ImportoDepositi and converts it with Cambio for
            ' eurodepositi.
            If C_Valuta = 1001 Then
                .Fields("ImportoDepositi").Value = Eurodepositi.Text
                .Fields("eurodepositi").Value = Eurodepositi.Text
            Else
                .Fields("ImportoDepositi").Value = Eurodepositi.Text
                .Fields("eurodepositi").Value = Cambio(DataCombo4.Text, .Fields("ImportoDepositi").Value, Me.DataReport.Text)
            End If
            ' A negative deposit ends up as a withdrawal of the same size: Eurodepositi -30 posts
            ' europrelievi 30 and ImportoPrelievi 30, which moves the row to the other side.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("ImportoPrelievi").Value < 0 Then
                .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                .Fields("ImportoPrelievi").Value = 0
            End If
            If .Fields("ImportoDepositi").Value < 0 Then
                .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                .Fields("ImportoDepositi").Value = 0
            End If
            .Fields("IdValuta").Value = C_Valuta
            .Fields("NumeroTransazione").Value = iii
            .Fields("idprogettorendiconto").Value = Cd_Progetto

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With
            Cn_rcd1Update(rrcd4)




' Target of the empty-deposit jump; execution also falls through to here after row 2 is saved.
Acquisti:

            ' Row 3 is a second debit, of Acconti2 to C_contoCp2, written only when both are
            ' filled. That matches the amount added to TotaleNetto at the start, and the row is
            ' built the same way as row 2.
            If Not IsNt(Acconti2.Text) And Not IsNt(C_contoCp2) Then
                .AddNew()
                .Fields("Correzione").Value = 0
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                Stringa = CampoDes.Text & "  " & DataAcquisti.Text
                If Len(Stringa) < 61 Then
                    .Fields("Description").Value = Stringa
                Else
                    .Fields("Description").Value = Mid(Stringa, 1, 60)
                End If
                .Fields("Ref_Nr").Value = Ref_Nr.Text
                If Not IsDBNull(NrPr.Text) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If
                .Fields("idconto").Value = C_contoCp2
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = N_Badge
                End If
                .Fields("IdProgettoAdmin").Value = 0
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                .Fields("DataReport").Value = Me.DataReport.Text
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                ' Same currency rule as row 2: Acconti2 goes in both columns for 1001 and is
                ' converted with Cambio otherwise.
                If C_Valuta = 1001 Then
                    .Fields("ImportoDepositi").Value = Acconti2.Text
                    .Fields("eurodepositi").Value = Acconti2.Text
                Else
                    .Fields("ImportoDepositi").Value = Acconti2.Text
                    .Fields("eurodepositi").Value = Cambio(DataCombo4.Text, .Fields("ImportoDepositi").Value, Me.DataReport.Text)
                End If
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                .Fields("IdValuta").Value = C_Valuta
                .Fields("NumeroTransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With
                Cn_rcd1Update(rrcd4)
            End If


            ' Closing rrcd4 ends the invoice transaction's recordset; each payment block opens it
            ' again.
            .Close()
        End With
        Close_rrcd()
        ' iii is reused by the payment blocks below, so the invoice number is copied to the form
        ' now, before it can be overwritten.
        NumeroTransazione.Text = iii

        ' These refresh calls take the invoice number and the global sede, and they run only after
        ' every invoice row has been saved.
        CreaViewes_14.P_AggiornaLoco(iii, Id_SedeGlobale)
        AggiornaScadenziari(iii, Id_SedeGlobale, 0)
        P_AggiornaNrPr(iii, Id_SedeGlobale)
        ' A non-empty Acconti posts a separate payment transaction, with a new number shown in
        ' N_Pagamento. It credits C_contoCp with Acconti and debits the same amount to the
        ' contact's account C_Conto, offsetting part of the invoice credit. With an invoice credit
        ' of 120 and Acconti of 50, the contact's account nets 70.
        If Not IsNt(Acconti.Text) Then
1000:
            AggiornaProgressivoPrimaNota(iii)
            N_Pagamento.Text = iii
            With rrcd4

                'registriamo la scrittura
                TblOutput = "select * from PartitaDoppia where idtransazione=0"
                ' TblOutput was just set to the same append query. The recordset has to be opened
                ' again because it was closed after the invoice rows.
                .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .AddNew()
                .Fields("Correzione").Value = 0
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If
                ' Payment rows carry an empty Ref_Nr and the prefix "Pag. " in the description.
                ' The 60-character cap counts the prefix, so at most 55 characters of CampoDes
                ' fit.
                .Fields("Ref_Nr").Value = ""
                If Not IsDBNull(NrPr.Text) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If
                ' The credit side of the payment goes to C_contoCp, with no contact and the fixed
                ' project 10000001.
                .Fields("idconto").Value = C_contoCp
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = N_Badge
                End If
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idprogetto").Value = 10000001
                .Fields("idContatto").Value = 0
                .Fields("DataReport").Value = Me.DataReport.Text
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                ' Codes above 1001 keep Acconti in ImportoPrelievi and convert it; otherwise
                ' Acconti goes to europrelievi and, for 1001, is copied back to ImportoPrelievi
                ' below.
                If C_Valuta > 1001 Then
                    .Fields("ImportoDepositi").Value = 0
                    .Fields("ImportoPrelievi").Value = Acconti.Text
                    .Fields("europrelievi").Value = Cambio(DataCombo4.Text, .Fields("ImportoPrelievi").Value, Me.DataReport.Text)
                    .Fields("eurodepositi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = Acconti.Text
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                .Fields("IdValuta").Value = C_Valuta
                .Fields("NumeroTransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With
                Cn_rcd1Update(rrcd4)

                ' The second payment row debits C_Conto for C_Contatto with the same Acconti
                ' amount, so the transaction balances.
                .AddNew()
                .Fields("Correzione").Value = 0
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("idprogetto").Value = 10000001
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If

                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = C_Conto
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = N_Badge
                End If
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = C_Contatto
                .Fields("DataReport").Value = Me.DataReport.Text
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                ' Codes above 1001 place Acconti in ImportoDepositi and convert it. Code 1001 or
                ' lower writes it to eurodepositi, and it is copied to ImportoDepositi only for
                ' 1001.
                If C_Valuta > 1001 Then
                    .Fields("ImportoDepositi").Value = Acconti.Text
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = Cambio(DataCombo4.Text, .Fields("ImportoDepositi").Value, Me.DataReport.Text)
                Else
                    .Fields("eurodepositi").Value = Acconti.Text
                    .Fields("europrelievi").Value = 0
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                .Fields("IdValuta").Value = C_Valuta
                .Fields("NumeroTransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                On Error GoTo GestioneErrore
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With
                Cn_rcd1Update(rrcd4)
                .Close()
            End With
            ' Refreshes for the payment number; AggiornaScadenziari for it follows after the End
            ' If.
            CreaViewes_14.P_AggiornaLoco(iii, Id_SedeGlobale)
            P_AggiornaNrPr(iii, Id_SedeGlobale)
        End If

        ' iii holds the payment number when Acconti was posted. Otherwise it holds the invoice
        ' number, which then gets a second AggiornaScadenziari call.
        AggiornaScadenziari(iii, Id_SedeGlobale, 0)


        ' A non-empty Acconti1 posts one more transaction, numbered in N_Pagamento1. It credits
        ' C_ContoCp1 with a "Rit. " description and debits C_Conto for the contact with a "Pag. "
        ' description, both for Acconti1.
        If Not IsNt(Acconti1.Text) Then
2000:
            AggiornaProgressivoPrimaNota(iii)
            N_Pagamento1.Text = iii
            With rrcd4

                'registriamo la scrittura
                .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .AddNew()
                .Fields("Correzione").Value = 0
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                If Len("Rit. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Rit. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Rit. " & CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = ""
                ' The credit side of this transaction goes to C_ContoCp1, with no contact and the
                ' fixed project 10000001.
                .Fields("idconto").Value = C_ContoCp1
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = N_Badge
                End If
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idprogetto").Value = 10000001
                .Fields("idContatto").Value = 0
                .Fields("DataReport").Value = Me.DataReport.Text
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                ' Same currency split as the first payment's credit row: codes above 1001 convert
                ' through Cambio, and lower codes fill europrelievi directly.
                If C_Valuta > 1001 Then
                    .Fields("ImportoDepositi").Value = 0
                    .Fields("ImportoPrelievi").Value = Acconti1.Text
                    .Fields("europrelievi").Value = Cambio(DataCombo4.Text, .Fields("ImportoPrelievi").Value, Me.DataReport.Text)
                    .Fields("eurodepositi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = Acconti1.Text
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                .Fields("IdValuta").Value = C_Valuta
                .Fields("NumeroTransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With
                Cn_rcd1Update(rrcd4)

                .AddNew()
                .Fields("Correzione").Value = 0
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("idprogetto").Value = 10000001
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = ""
                ' The debit side is tied to C_Contatto on C_Conto, like the other contact rows, so
                ' the amount reduces what the invoice credited to that contact.
                .Fields("idContatto").Value = C_Contatto
                .Fields("idconto").Value = C_Conto
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = N_Badge
                End If
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("DataReport").Value = Me.DataReport.Text
                .Fields("ImportoDepositi").Value = 0
                .Fields("ImportoPrelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                If C_Valuta > 1001 Then
                    .Fields("ImportoDepositi").Value = Acconti1.Text
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = Cambio(DataCombo4.Text, .Fields("ImportoDepositi").Value, Me.DataReport.Text)
                Else
                    .Fields("eurodepositi").Value = Acconti1.Text
                    .Fields("europrelievi").Value = 0
                    .Fields("ImportoPrelievi").Value = 0
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("ImportoPrelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                .Fields("IdValuta").Value = C_Valuta
                .Fields("NumeroTransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto
                On Error GoTo GestioneErrore
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("ImportoDepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("ImportoPrelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("ImportoDepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("ImportoPrelievi").Value * 0
                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("ImportoDepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("ImportoPrelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With
                Cn_rcd1Update(rrcd4)
            End With
            ' rrcd4 is closed before the refresh calls, as in the first payment block.
            rrcd4.Close()
            CreaViewes_14.P_AggiornaLoco(iii, Id_SedeGlobale)
            P_AggiornaNrPr(iii, Id_SedeGlobale)


        End If
' Errore is reached both by falling through and by Resume from the handler, so Close_rrcd and
' AggiornaScadenziari run after success and after an error. On success, this is one more call for
' the last number used.
Errore:
        Close_rrcd()

        AggiornaScadenziari(iii, Id_SedeGlobale, 0)

Acquisti2:
        Close_rrcd()
        Exit Sub

' Shows the error text, then Resume Errore clears the error and continues at the cleanup. Postings
' not yet reached are skipped, but Close_rrcd and AggiornaScadenziari still run.
GestioneErrore:
        MsgBox(Err.Description)
        Resume Errore
    End Sub


End Class
