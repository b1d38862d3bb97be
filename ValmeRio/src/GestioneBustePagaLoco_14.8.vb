' Records one worker's pay as rows of the PartitaDoppia table through ADO, taking amounts, dates,
' side (Combo1) and currency from the form's boxes. RegistraStipendi reads the contact and settles
' project and site. It then appends a net-pay row, either up to five charge rows or one IRPEF row,
' and a row on Cd_conto, all under one transaction number. A payment pair and an advance pair may
' follow, each under a fresh number from AggiornaProgressivoPrimaNota. State is shared through
' class fields such as iii, cn, the rrcd recordsets, C_Contatto, Cd_Progetto and C_Valuta. Each
' row runs AddNew, fields, amounts, sign correction, reporting fields, then Cn_rcd1Update.
Imports ADODB
Partial Friend Class GestioneBustePagaLoco_14
	Inherits System.Windows.Forms.Form
    ' The head office's base project, on which the net pay, IRPEF, payment and advance rows are
    ' written, as the correction of a payslip (GestioneBustePagaLocoCorrezione_14) writes them.
    Const Id_Progetto_Base As Double = 10000001
    ''' <summary>
    ''' The exit points come in order. NumeroTransazione reading -1 stops the sub before anything is
    ''' written. After the first group, empty Acconti and Advance, or an empty C_contoCp, end it
    ''' through Close_rrcd. The payment group runs only when Acconti is filled, and the advance
    ''' group only when Advance is filled and F_AnticipiEspatriati returns an account.
    ''' NumeroTransazione, N_Pagamento and N_Advance show the three numbers. The net-pay, payment
    ''' and advance rows pick their side on Combo1 being Credito, while the charge, IRPEF and
    ''' Cd_conto rows pick theirs on Combo1 being Debito.
    ''' </summary>
    Private Sub RegistraStipendi()
        Dim intero, Ore_Lavorative, Ore_Straordinario, Ore_Lavorative_Base, Taxfree, Valore_Tf, FondoTBC, FondoTBCcont As Double
        Dim Irpef, Irpef_Lorda, Acconto, Acconto_Dep, Acconto_Pre, acconto_dare, Acconto_Dare_Rend, acconto_avere, Acconto_Avere_Rend As Double
        Dim GG_lavorativi, ContributoPensione, Altradeduzione, ContoRil, Oneri, Oneri_Dep, Oneri_Pre, Rit_Acconto As Double
        Dim Oneri_Dare, OneriDepDare, ONeriPreDare, OneriAvere, oneridepAvere, OneriPreavere As Double
        Dim oneridepdarerend, oneripredarerend, oneridepavererend, oneripreavererend, oneridarerend, oneriavererend, Val_iso As Double
        Dim Recupero, Totale As New Double
        Dim Netto, Anticipo_Espatriaio, Irpef_Prima, Acconti_TFR, Liquidazione_TFR, Quota_TFR_meno4, Totale_TFR As Double
        Dim Netto_Meno_TFR, IRPEF_Su_TFR, Netto_Piu_TFR, IRPEF_Risparmio As Double
        Dim L_TotDeduzioni As Double, G_Coniuge As Double, G_Figli As Double, DescBustaPaga As String
        Dim conta0, Val_Cerca As Double
        Dim imporpagato As Double

        Dim nrtransazione, orePermesso, nrpermesso, nrMalattia, Oremalattia, oreFerie, nrFerie As Double
        Dim TEMP_GG_FERIE, DESCALLER, TEMP_GG_MALATTIA, TEMP_GG_PERMESSO As String

        Dim N_ADDIZIONALI, ALI_REGIONALI, ALI_COMUNALI, TRTdeduc, risultatoaddireg, imponibilecomunestato, risultatoaddicom, totaleimporti As Double


        Dim imponibileIRPEF, A_LORDA, A_Alirireg, A_alircom, A_Irpefnetta, GG_RITENUTE_DEPOSIT, GGRIT_DEPOSIT As Double


        Dim Cont_Max_Trasferta, Val_Coniuge_Progressivo, Val_Detrazioni_Figli, ridottoP, ValoreAssegnoFamiliare As Double

        Dim Val_iRPEF As Double


        Dim sofferenze As Double
        Dim inps As Double

        Dim Pros_Acconto, Rec_Sofferenze, Sof_Acconto, Pros_RecSofferenze, Pros_SofAcconto As Double

        Dim A, Cont_deduzioni, Val_Deduzioni, DetrValoreImp, Int0, Int1, imponibileimport, deltafamiliari, deltaconiuge, SommaDefiniva, SommaImpUp As Double

        Dim Deduzioni_1, nr_disoccupati, Regime_Disoccupato, Val_Regime_Dis, Int_perc_D As Double

        ' Salario and Addiz_Reg are Decimal while the other amounts are Double. Salario collects
        ' Eurodepositi plus, in personalized mode, the OneriOng boxes, and becomes the amount of
        ' the Cd_conto row.
        Dim Salario, Addiz_Reg As Decimal
        salario = 0D
        Addiz_Reg = 0D

        ' Adding 0D makes Visual Basic convert the box text to a number. An empty or non-numeric
        ' EmolumentoNetto raises a conversion error here, because On Error Resume Next is only set
        ' further down. intero is the amount of the net-pay row on the contact's account.
        intero = EmolumentoNetto.Text + 0D

        intero = EmolumentoNetto.Text + 0D
        Val_iso = 0
        Ore_Lavorative = 0
        Ore_Straordinario = 0
        G_Figli = 0
        ' Irpef, read from IrpefLorda, is the amount of the IRPEF row, which is written only
        ' outside personalized mode. Like intero, this conversion runs before error trapping
        ' starts.
        Irpef = IrpefLorda.Text + 0D
        Acconto = 0
        Liquidazione_TFR = Eurodepositi.Text + 0D

        ' Salario starts from the same Eurodepositi box that Liquidazione_TFR just took, and the
        ' personalized branch below may add to it.
        Salario = Eurodepositi.Text + 0D

        ' In personalized mode each OneriOng box for which IsNt is false is added to Salario, so
        ' the Cd_conto row carries those charges too. Example: Eurodepositi 1000, OneriOng0 50,
        ' OneriOng3 20 and the others flagged by IsNt gives Salario 1070. Flagged boxes are
        ' skipped before the + 0D conversion, so they never reach it.
        If C_Personalizza = True Then
            If IsNt(OneriOng0.Text) = False Then
                Salario = Salario + (OneriOng0.Text + 0D)
            End If


            If IsNt(OneriOng1.Text) = False Then
                Salario = Salario + (OneriOng1.Text + 0D)
            End If


            If IsNt(OneriOng2.Text) = False Then
                Salario = Salario + (OneriOng2.Text + 0D)
            End If


            If IsNt(OneriOng3.Text) = False Then
                Salario = Salario + (OneriOng3.Text + 0D)
            End If


            If IsNt(OneriOng4.Text) = False Then
                Salario = Salario + (OneriOng4.Text + 0D)
            End If

        Else
            ' Outside personalized mode Salario stays equal to Eurodepositi and the OneriOng boxes
            ' play no part.
            Salario = Salario
        End If


        ' Only a NumeroTransazione of -1 stops the sub here. When IsNt flags the box, or when it
        ' holds any other number, control jumps to CalcoliStipendio, which is the next line
        ' anyway. Text that IsNt does not flag but that is not numeric would fail the comparison
        ' with -1, and no error trapping is active yet.
        If IsNt(NumeroTransazione.Text) Then
            GoTo CalcoliStipendio
        Else
            If NumeroTransazione.Text <> -1 Then
                GoTo CalcoliStipendio
            End If
            Exit Sub
        End If
CalcoliStipendio:

        ' The contact id is appended straight into the SQL text. MoveFirst runs without an EOF
        ' test, so a C_Contatto with no row raises an error at this point. The row supplies
        ' collaboratore for the descriptions below, the default site of competence and
        ' TipoCollaboratore.
        TblInput = "select * from contatti where idcontatto = "
        TblInput = TblInput & C_Contatto
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        collaboratore = rrcd0.Fields("nomesocietà").Value

        C_SedeCompetenza = rrcd0.Fields("idsede").Value
        TipoCollaboratore = rrcd0.Fields("Idtipoanagrafica").Value
        rrcd0.Close()

        ' This settles the reporting project and its site. A Cd_Progetto above 10000001, the value
        ' of Id_Progetto_Base, takes its site from Sede_progetto. Any other value is reset to
        ' 10000001 and keeps the contact's site, or Id_SedeGlobale when that is missing. Example:
        ' Cd_Progetto 10000005 uses its own site, and 0 becomes 10000001. And does not
        ' short-circuit, so the comparison is evaluated even when IsNt flags Cd_Progetto.
        If IsNt(Cd_Progetto) = False And Cd_Progetto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(Cd_Progetto)
        Else
            Cd_Progetto = 10000001

            Cd_Progetto = Cd_Progetto
            If IsNt(C_SedeCompetenza) Then
                C_SedeCompetenza = Id_SedeGlobale
            End If
        End If

        ' This is a second fallback: if Sede_progetto left C_SedeCompetenza empty, Id_SedeGlobale
        ' is used, so each row below gets a site of competence.
        If IsNt(C_SedeCompetenza) = True Then
            Cd_Progetto = Cd_Progetto
            C_SedeCompetenza = Id_SedeGlobale
        End If
        Stringa = S_C_sql

        ' This reads the same contact again for its type. The value is taken by position 1, the
        ' second column of the select list, so reordering the columns changes what lands in
        ' TipoAnagrafica. When no row is found, TipoAnagrafica keeps its earlier value.
        TblInput = "Select nomesocietà, idtipoanagrafica from contatti where idcontatto=" & C_Contatto
        rrcd10.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd10.EOF = False Then
            TipoAnagrafica = rrcd10.Fields(1).Value
        End If
        rrcd10.Close()

        ' This fetches the first transaction number. Whatever iii holds after this call is written
        ' as numerotransazione on every row of the first group and is later shown in
        ' NumeroTransazione.
        AggiornaProgressivoPrimaNota(iii)


        ' From here on a runtime error does not stop the sub: the failing statement is skipped and
        ' the next one runs. A failed lookup therefore leaves its field unset while Cn_rcd1Update
        ' is still called for the row.
        On Error Resume Next

        ' The query text stays in TblOutput and is reused to reopen rrcd4 for the payment and
        ' advance groups. In this sub rrcd4 is only used to append rows, each one started with
        ' AddNew.
        TblOutput = "select * from PartitaDoppia where idtransazione =0"
        With rrcd4
            .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' The first row of the group is the net pay, on the contact's own account. It has the
            ' base project as idprogetto and the resolved Cd_Progetto as its reporting project.
            .AddNew()
            .Fields("Correzione").Value = 0
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("idprogetto").Value = Id_Progetto_Base
            ' dataTransazione and dataFattura both take the payslip date in Databusta. DataReport
            ' is the date used for the currency conversion and the reporting rates further down.
            .Fields("dataTransazione").Value = Databusta.Text
            .Fields("dataFattura").Value = Databusta.Text
            .Fields("DataReport").Value = DataReport.Text


            ' When the tested text reaches 61 characters or more, the prefix is dropped and name
            ' plus date are cut to 60. Example: with the 11-character Emolumento prefix, a
            ' 50-character name and a 10-character date, the test gives 11+50+2+10 = 73. Mid then
            ' keeps 60 of the 61 characters of name, space and date, losing the date's last
            ' character.
            If Id_LinguaClient = "IT" Then
                If Len("Emolumento " & collaboratore & "  " & DataReport.Text) < 61 Then
                    .Fields("Description").Value = "Emolumento " & collaboratore & " " & DataReport.Text
                Else
                    .Fields("Description").Value = Mid(collaboratore & " " & DataReport.Text, 1, 60)
                End If
            Else
                ' The same rule applies when the client language is not IT, with the 7-character
                ' Salary prefix. A 40-character name and a 10-character date test as 7+40+2+10 =
                ' 59, so the full text is written.
                If Len("Salary " & collaboratore & "  " & DataReport.Text) < 61 Then
                    .Fields("Description").Value = "Salary " & collaboratore & " " & DataReport.Text
                Else
                    .Fields("Description").Value = Mid(collaboratore & " " & DataReport.Text, 1, 60)
                End If
            End If

            ' Ref_Nr is left empty on the net-pay row, while the charge, Cd_conto and payment rows
            ' copy the Ref_Nr box.
            .Fields("Ref_Nr").Value = ""

            ' NrPr.Text is a String and never DBNull, so this test always passes and NrPr is
            ' copied whether or not the box holds anything.
            If Not IsDBNull(NrPr.Text) Then
                .Fields("NrPr").Value = NrPr.Text

            End If

            .Fields("idContatto").Value = C_Contatto
            ' The contact's account comes from IdContoRiLeggi and is kept in C_Conto. IdGruppo is
            ' whatever Conto_Collegato returns for that account, read back from the field just
            ' set, so idconto must be written first.
            C_Conto = IdContoRiLeggi(.Fields("idContatto").value)

            .Fields("idconto").Value = C_Conto

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)

            ' All four amount fields start at zero so that only the side and currency chosen below
            ' carry a value.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            ' C_Valuta above 1001 puts intero in the importo fields, and Cambio, given DcValuta
            ' and DataReport, fills the euro fields. Any other C_Valuta writes intero straight to
            ' the euro fields. Combo1 equal to Credito picks the deposit side, and any other text
            ' the withdrawal side. Example: C_Valuta 1002, Credito and intero 800 give
            ' importodepositi 800, with eurodepositi from Cambio and europrelievi from Cambio of
            ' 0.
            If C_Valuta > 1001 Then
                If Combo1.Text = "Credito" Then
                    .Fields("importodepositi").Value = intero
                    .Fields("importoprelievi").Value = 0

                    .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                Else
                    ' Any Combo1 text other than Credito lands here, including an empty combo, so
                    ' the net pay is then posted as a withdrawal.
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = intero
                    .Fields("europrelievi").Value = 0
                    .Fields("eurodepositi").Value = 0

                    .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                End If
            Else

                ' For a C_Valuta of 1001 or lower the importo fields stay zero here. They are
                ' filled from the euro fields only for IdValuta 1001, just before the reporting
                ' amounts are computed.
                If Combo1.Text = "Credito" Then
                    .Fields("eurodepositi").Value = intero
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = intero
                End If
            End If

            'FIX Valori Errati
            If .Fields("europrelievi").Value < 0 Then
                ' A negative withdrawal is moved to the deposit side as a positive amount.
                ' Example: europrelievi -200 gives eurodepositi 200 and europrelievi 0,
                ' overwriting any deposit already there.
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            ' This check runs after the withdrawal check, so an amount just moved is positive and
            ' is not moved back. If both sides were negative, say europrelievi -200 and
            ' eurodepositi -50, the result is eurodepositi 200 and europrelievi 0, and the -50 is
            ' overwritten.
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            ' The same correction is applied to the transaction-currency fields, separately from
            ' the euro fields. Example: intero -500 with C_Valuta 1002 and Credito ends as
            ' importoprelievi 500 and importodepositi 0.
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            ' idsede is Id_SedeGlobale on every row this sub writes, apart from the administrative
            ' and competence sites set above. numerotransazione ties this row to the rest of its
            ' group through iii.
            .Fields("IdValuta").Value = C_Valuta

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("idprogettorendiconto").Value = Cd_Progetto


            ' A badge is stored only when F_UsaBadge accepts the account, and its value comes from
            ' F_Badge for the contact.
            If F_UsaBadge(.Fields("idconto").value) Then
                .Fields("Badge").Value = F_Badge(C_Contatto)
            End If


            ' This re-arms the resume-next handling that is already active, so errors while
            ' filling the reporting fields are skipped too.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' The reporting amounts below are computed from the importo fields, which stay zero
            ' when the amount went straight to the euro fields. For IdValuta 1001 they are first
            ' copied from the euro fields. Without this step, Darerendiconto and AvereRendiconto
            ' would be zero for such rows.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' DValuta and AValuta are each an amount times zero, so they end at 0 whatever the
            ' amounts are.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            With rrcd4
                ' Each reporting amount is the matching importo amount times the rate
                ' F_TassoRendiconto gives for the row's currency, DataReport and reporting
                ' project, and TassoCambio is the inverse of that rate. Example: importodepositi
                ' 1000 at a rate of 0.8 gives Darerendiconto 800, AvereRendiconto 0 and
                ' TassoCambio 1.25. The rate is looked up three times with the same arguments.
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                ' IsoValuta follows the report currency of the reporting project, through
                ' F_ValutaReport and F_ValutaIso, and not the row's own IdValuta.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            End With

            ' Each row is completed and handed to Cn_rcd1Update before the next AddNew on rrcd4,
            ' so every field must be set above this call.
            Cn_rcd1Update(rrcd4)

            ' Personalized mode writes one extra row for each index 0 to 4 whose Oneri or OneriOng
            ' box is filled, and it writes no IRPEF row. Outside this mode the IRPEF row below is
            ' considered instead.
            If C_Personalizza = True Then
                ' The row for charge index 0 is written when either Oneri0 or OneriOng0 passes the
                ' IsNt test. It sits on account ArrOneri(0) and carries the sum of both boxes.
                If IsNt(Oneri0.Text) = False Or IsNt(OneriOng0.Text) = False Then
                    .AddNew
                    .Fields("Correzione").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = iii
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    .Fields("dataTransazione").Value = Databusta.Text
                    .Fields("dataFattura").Value = Databusta.Text
                    .Fields("DataReport").Value = DataReport.Text
                    ' The Oneri Locali prefix is 13 characters long. Example: a 40-character name
                    ' and a 10-character date give 13+40+2+10 = 65, so Mid keeps the first 60
                    ' characters, which hold only the first 5 characters of the date.
                    DescBustaPaga = "Oneri Locali " & collaboratore & "  " & DataReport.Text

                    If Len(DescBustaPaga) < 61 Then
                        .Fields("Description").Value = DescBustaPaga
                    Else
                        .Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = Ref_Nr.Text

                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text
                    End If

                    ' The account comes from ArrOneri(0). Unlike the net-pay row, idprogetto is
                    ' the project Progetto_Collegato links to that account rather than
                    ' Id_Progetto_Base.
                    .Fields("idconto").Value = ArrOneri(0)

                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)
                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").value)

                    ' idContatto 0 leaves the charge row unlinked to the contact; only the Badge
                    ' test below still uses C_Contatto.
                    .Fields("idContatto").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0

                    ' The side rules differ from the net-pay row. Here Combo1 equal to Debito
                    ' picks the withdrawal side and any other text the deposit side, and only a
                    ' C_Valuta of exactly 1001 writes straight to the euro fields. Example: Oneri0
                    ' 120, OneriOng0 30, C_Valuta 1001 and Debito give europrelievi 150. A box
                    ' flagged by IsNt adds 0D.
                    If C_Valuta = 1001 Then
                        If Combo1.Text = "Debito" Then
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + If(IsNt(Oneri0.Text), 0D, Oneri0.Text + 0D) + If(IsNt(OneriOng0.Text), 0D, OneriOng0.Text + 0D)
                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + If(IsNt(Oneri0.Text), 0D, Oneri0.Text + 0D) + If(IsNt(OneriOng0.Text), 0D, OneriOng0.Text + 0D)
                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + If(IsNt(Oneri0.Text), 0D, Oneri0.Text + 0D) + If(IsNt(OneriOng0.Text), 0D, OneriOng0.Text + 0D)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + If(IsNt(Oneri0.Text), 0D, Oneri0.Text + 0D) + If(IsNt(OneriOng0.Text), 0D, OneriOng0.Text + 0D)
                        End If
                        ' For any other currency the sum goes to the importo fields, and both euro
                        ' fields are recomputed through Cambio, the zero side included.
                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    'FIX Valori Errati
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

                    ' IdProgettoAdmin is set to 0 on the charge and IRPEF rows. The net-pay,
                    ' Cd_conto, payment and advance rows do not write it.
                    .Fields("IdProgettoAdmin").Value = 0
                    If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    ' This is the same copy as on the net-pay row, so the reporting amounts below
                    ' see the charge amount when IdValuta is 1001.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    End With

                    ' This saves the index-0 charge row. The checks for indexes 1 to 4 follow
                    ' independently, so any mix of filled boxes gives that many rows.
                    Cn_rcd1Update(rrcd4)
                End If

                ' This is the index 1 row, on ArrOneri(1). Example: Oneri1 flagged by IsNt and
                ' OneriOng1 40 still writes a row of 40, since either box alone is enough.
                If IsNt(Oneri1.Text) = False Or IsNt(OneriOng1.Text) = False Then
                    .AddNew
                    .Fields("Correzione").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = iii
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    .Fields("dataTransazione").Value = Databusta.Text
                    .Fields("dataFattura").Value = Databusta.Text
                    .Fields("DataReport").Value = DataReport.Text


                    DescBustaPaga = "Oneri Locali " & collaboratore & "  " & DataReport.Text
                    If Len(DescBustaPaga) < 61 Then
                        .Fields("Description").Value = DescBustaPaga
                    Else
                        .Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = Ref_Nr.Text

                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text
                    End If

                    ' ArrOneri(1) supplies the account, and IdGruppo and idprogetto are both
                    ' derived from it, so they must be written after idconto.
                    .Fields("idconto").Value = ArrOneri(1)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)
                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").value)

                    .Fields("idContatto").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    ' The amount is the sum of Oneri1 and OneriOng1. Example: C_Valuta 1002,
                    ' Credito, Oneri1 100 and OneriOng1 40 give importodepositi 140. eurodepositi
                    ' then comes from Cambio, and europrelievi from Cambio of 0.
                    If C_Valuta = 1001 Then
                        If Combo1.Text = "Debito" Then
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + If(IsNt(Oneri1.Text), 0D, Oneri1.Text + 0D) + If(IsNt(OneriOng1.Text), 0D, OneriOng1.Text + 0D)
                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + If(IsNt(Oneri1.Text), 0D, Oneri1.Text + 0D) + If(IsNt(OneriOng1.Text), 0D, OneriOng1.Text + 0D)
                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + If(IsNt(Oneri1.Text), 0D, Oneri1.Text + 0D) + If(IsNt(OneriOng1.Text), 0D, OneriOng1.Text + 0D)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + If(IsNt(Oneri1.Text), 0D, Oneri1.Text + 0D) + If(IsNt(OneriOng1.Text), 0D, OneriOng1.Text + 0D)
                        End If

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    'FIX Valori Errati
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
                    If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    End With

                    Cn_rcd1Update(rrcd4)
                End If

                ' This is the index 2 row, on ArrOneri(2), under the same iii as the rest of the
                ' first group.
                If IsNt(Oneri2.Text) = False Or IsNt(OneriOng2.Text) = False Then
                    .AddNew
                    .Fields("Correzione").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = iii
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    .Fields("dataTransazione").Value = Databusta.Text
                    .Fields("dataFattura").Value = Databusta.Text
                    .Fields("DataReport").Value = DataReport.Text


                    DescBustaPaga = "Oneri Locali " & collaboratore & "  " & DataReport.Text

                    If Len(DescBustaPaga) < 61 Then
                        .Fields("Description").Value = DescBustaPaga
                    Else
                        .Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = Ref_Nr.Text

                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text
                    End If

                    .Fields("idconto").Value = ArrOneri(2)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)
                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").value)

                    .Fields("idContatto").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    ' A C_Valuta below 1001 is treated here like any currency other than 1001,
                    ' going through the importo fields and Cambio. The net-pay row instead puts
                    ' such a value straight into the euro fields.
                    If C_Valuta = 1001 Then
                        If Combo1.Text = "Debito" Then
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + If(IsNt(Oneri2.Text), 0D, Oneri2.Text + 0D) + If(IsNt(OneriOng2.Text), 0D, OneriOng2.Text + 0D)
                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + If(IsNt(Oneri2.Text), 0D, Oneri2.Text + 0D) + If(IsNt(OneriOng2.Text), 0D, OneriOng2.Text + 0D)
                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + If(IsNt(Oneri2.Text), 0D, Oneri2.Text + 0D) + If(IsNt(OneriOng2.Text), 0D, OneriOng2.Text + 0D)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + If(IsNt(Oneri2.Text), 0D, Oneri2.Text + 0D) + If(IsNt(OneriOng2.Text), 0D, OneriOng2.Text + 0D)
                        End If

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    'FIX Valori Errati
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
                    If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    End With

                    Cn_rcd1Update(rrcd4)
                End If

                ' This is the index 3 row, on ArrOneri(3). It is written when Oneri3 or OneriOng3
                ' is filled, whatever happened for indexes 0 to 2.
                If IsNt(Oneri3.Text) = False Or IsNt(OneriOng3.Text) = False Then

                    .AddNew
                    .Fields("Correzione").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = iii
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    .Fields("dataTransazione").Value = Databusta.Text
                    .Fields("dataFattura").Value = Databusta.Text
                    .Fields("DataReport").Value = DataReport.Text


                    DescBustaPaga = "Oneri Locali " & collaboratore & "  " & DataReport.Text

                    If Len(DescBustaPaga) < 61 Then
                        .Fields("Description").Value = DescBustaPaga
                    Else
                        .Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = Ref_Nr.Text

                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text
                    End If

                    .Fields("idconto").Value = ArrOneri(3)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)

                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").value)

                    .Fields("idContatto").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    ' Example: Oneri3 75.5 alone, C_Valuta 1001 and Combo1 Credito give
                    ' eurodepositi 75.5. The importo fields are then copied from the euro fields
                    ' below.
                    If C_Valuta = 1001 Then
                        If Combo1.Text = "Debito" Then
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + If(IsNt(Oneri3.Text), 0D, Oneri3.Text + 0D) + If(IsNt(OneriOng3.Text), 0D, OneriOng3.Text + 0D)
                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + If(IsNt(Oneri3.Text), 0D, Oneri3.Text + 0D) + If(IsNt(OneriOng3.Text), 0D, OneriOng3.Text + 0D)
                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + If(IsNt(Oneri3.Text), 0D, Oneri3.Text + 0D) + If(IsNt(OneriOng3.Text), 0D, OneriOng3.Text + 0D)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + If(IsNt(Oneri3.Text), 0D, Oneri3.Text + 0D) + If(IsNt(OneriOng3.Text), 0D, OneriOng3.Text + 0D)
                        End If
                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    'FIX Valori Errati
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
                    If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    End With

                    Cn_rcd1Update(rrcd4)
                End If

                ' This is the last charge row, index 4 on ArrOneri(4), the highest index this sub
                ' reads from ArrOneri.
                If IsNt(Oneri4.Text) = False Or IsNt(OneriOng4.Text) = False Then
                    .AddNew
                    .Fields("Correzione").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("numerotransazione").Value = iii
                    .Fields("idprogettorendiconto").Value = Cd_Progetto
                    .Fields("IdSedeAmm").Value = C_SedeAmm
                    .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    .Fields("dataTransazione").Value = Databusta.Text
                    .Fields("dataFattura").Value = Databusta.Text
                    .Fields("DataReport").Value = DataReport.Text


                    DescBustaPaga = "Oneri Locali " & collaboratore & "  " & DataReport.Text

                    If Len(DescBustaPaga) < 61 Then
                        .Fields("Description").Value = DescBustaPaga
                    Else
                        .Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                    End If

                    .Fields("Ref_Nr").Value = Ref_Nr.Text

                    If Not IsDBNull(NrPr.Text) Then
                        .Fields("NrPr").Value = NrPr.Text
                    End If

                    .Fields("idconto").Value = ArrOneri(4)
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)
                    .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").value)


                    .Fields("idContatto").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = 0


                    ' Example: Oneri4 200, OneriOng4 -20, C_Valuta 1001 and Debito give
                    ' europrelievi 180. A sum below zero would be moved to the deposit side by the
                    ' checks that follow.
                    If C_Valuta = 1001 Then
                        If Combo1.Text = "Debito" Then
                            .Fields("europrelievi").Value = .Fields("europrelievi").Value + If(IsNt(Oneri4.Text), 0D, Oneri4.Text + 0D) + If(IsNt(OneriOng4.Text), 0D, OneriOng4.Text + 0D)
                        Else
                            .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + If(IsNt(Oneri4.Text), 0D, Oneri4.Text + 0D) + If(IsNt(OneriOng4.Text), 0D, OneriOng4.Text + 0D)
                        End If
                    Else
                        If Combo1.Text = "Debito" Then
                            .Fields("importoprelievi").Value = .Fields("importoprelievi").Value + If(IsNt(Oneri4.Text), 0D, Oneri4.Text + 0D) + If(IsNt(OneriOng4.Text), 0D, OneriOng4.Text + 0D)
                        Else
                            .Fields("importodepositi").Value = .Fields("importodepositi").Value + If(IsNt(Oneri4.Text), 0D, Oneri4.Text + 0D) + If(IsNt(OneriOng4.Text), 0D, OneriOng4.Text + 0D)
                        End If
                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    'FIX Valori Errati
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
                    If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If
                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    With rrcd4
                        .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                        .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                        .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    End With

                    Cn_rcd1Update(rrcd4)
                End If

            ElseIf IsNt(Irpef) = False Then
                ' Outside personalized mode the IRPEF row is written when IsNt(Irpef) is false. It
                ' goes on account C_Irpef with no contact, and no charge rows are written in this
                ' case.
                rrcd4.AddNew
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idprogetto").Value = Id_Progetto_Base
                rrcd4.Fields("dataTransazione").Value = Databusta.Text
                rrcd4.Fields("dataFattura").Value = Databusta.Text

                ' The IRPEF row reuses the Oneri Locali description wording and the same
                ' 60-character cut.
                DescBustaPaga = "Oneri Locali " & collaboratore & "  " & DataReport.Text

                If Len(DescBustaPaga) < 61 Then
                    rrcd4.Fields("Description").Value = DescBustaPaga
                Else
                    rrcd4.Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                End If

                ' Ref_Nr stays empty on this row, as on the net-pay row.
                rrcd4.Fields("Ref_Nr").Value = ""

                If Not IsDBNull(NrPr.Text) Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If

                rrcd4.Fields("idconto").Value = C_Irpef

                ContoRil = Conto_Collegato(rrcd4.Fields("idconto").value) ' Troviamo eventuali raggruppamenti 

                rrcd4.Fields("IdGruppo").Value = ContoRil

                rrcd4.Fields("idContatto").Value = 0

                ' DataReport is set later here than on the other rows, but still before the
                ' reporting-rate lookups below that read it.
                rrcd4.Fields("DataReport").Value = DataReport.Text

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                ' Debito puts the IRPEF amount on the withdrawal side, as for the charge rows.
                ' Example: Irpef 250, C_Valuta 1002 and Credito give importodepositi 250, and
                ' Cambio fills both euro fields.
                If C_Valuta = 1001 Then
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("europrelievi").Value = Irpef
                    Else
                        rrcd4.Fields("eurodepositi").Value = Irpef
                    End If
                Else
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("importoprelievi").Value = Irpef
                    Else
                        rrcd4.Fields("importodepositi").Value = Irpef
                    End If

                    ' .Fields here refers to rrcd4 through the enclosing With block, so it reads
                    ' the same record as rrcd4.Fields.
                    rrcd4.Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                    rrcd4.Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)


                End If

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

                ' IdValuta must be written before the 1001 check below, which reads it back from
                ' the record.
                rrcd4.Fields("IdValuta").Value = C_Valuta
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = Cd_Progetto
                rrcd4.Fields("IdProgettoAdmin").Value = 0


                If F_UsaBadge(rrcd4.Fields("idconto").value) Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With

                Cn_rcd1Update(rrcd4)

            End If

            ' Salario is a Decimal, so Not IsNumeric is always False and only IsNt(Salario) can
            ' skip the row. The Cd_conto row is written in the Else branch.
            If Not IsNumeric(Salario) Or IsNt(Salario) = True Then
            Else

                ' idContatto is set to 0 here and again after the account.
                rrcd4.AddNew
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("dataTransazione").Value = Databusta.Text
                rrcd4.Fields("dataFattura").Value = Databusta.Text
                rrcd4.Fields("DataReport").Value = DataReport.Text


                ' The description is the free text in CampoDes, cut to 60 characters when longer.
                ' The other rows build theirs from the contact name.
                DescBustaPaga = CampoDes.Text
                If Len(DescBustaPaga) < 61 Then
                    rrcd4.Fields("Description").Value = DescBustaPaga
                Else
                    rrcd4.Fields("Description").Value = Mid(DescBustaPaga, 1, 60)
                End If

                rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text

                If Not IsDBNull(NrPr.Text) Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If

                ' The row goes on account Cd_conto, with group and project both derived from it
                ' through Conto_Collegato and Progetto_Collegato.
                rrcd4.Fields("idconto").Value = Cd_conto

                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").value)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").value)

                rrcd4.Fields("idContatto").Value = 0

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0
                ' The side is the reverse of the charge and IRPEF rows: Debito puts Salario on
                ' deposits, and anything else on withdrawals. Example: C_Valuta 1001, Debito,
                ' EmolumentoNetto and Eurodepositi both 1000, and OneriOng0 50 alone. The contact
                ' row takes 1000 and the charge row 50 as withdrawals, while this row takes
                ' Salario 1050 as a deposit.
                If C_Valuta = 1001 Then
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("eurodepositi").Value = Salario
                    Else
                        rrcd4.Fields("europrelievi").Value = Salario
                    End If
                Else
                    If Combo1.Text = "Debito" Then
                        rrcd4.Fields("importodepositi").Value = Salario
                    Else
                        rrcd4.Fields("importoprelievi").Value = Salario
                    End If

                    ' Here the deposit side is converted first, the reverse of the other rows.
                    ' Each Cambio call reads only its own field, so the order has no effect.
                    rrcd4.Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    rrcd4.Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                End If
                'FIX Valori Errati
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

                ' IdValuta is written after the amounts but before the 1001 check below, which
                ' reads it back from the record.
                rrcd4.Fields("IdValuta").Value = C_Valuta
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = Cd_Progetto

                If F_UsaBadge(rrcd4.Fields("idconto").value) Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With

                ' This saves the Cd_conto row, the last row of the first group.
                Cn_rcd1Update(rrcd4)
            End If

            rrcd0.Close()

            ' Closing rrcd4 ends the first group; the payment and advance groups reopen it with
            ' TblOutput.
            .Close()
        End With

        ' The first group's number is shown in NumeroTransazione. It is then passed, with the
        ' global site, to CheckDifferenceNTransazione, P_AggiornaLoco and P_AggiornaNrPr, before
        ' any new number is fetched.
        NumeroTransazione.Text = iii
        CheckDifferenceNTransazione(iii, Id_SedeGlobale)
        P_AggiornaLoco(iii, Id_SedeGlobale)
        P_AggiornaNrPr(iii, Id_SedeGlobale)
        ' Without Acconti and without Advance the sub ends here. With only Advance filled, the
        ' payment block is skipped and the advance block further down still runs.
        If IsNt(Acconti.Text) And IsNt(Advance.Text) Then
            Close_rrcd()
            Exit Sub
        End If

        ' Without C_contoCp there is no account for the payment's first row. Neither the payment
        ' nor the advance group is then written, even when their boxes are filled.
        If IsNt(C_contoCp) Then
            Close_rrcd()
            Exit Sub
        End If

        'Registrazione del pagamento

        If IsNt(Acconti.Text) = False Then
            ' This block is skipped when Acconti is empty and only the advance is to be posted.
            ' The payment pair gets its own number, shown in N_Pagamento.
            AggiornaProgressivoPrimaNota(iii)
            N_Pagamento.Text = iii

            With rrcd4

                ' rrcd4 was closed at the end of the first group and is reopened with the same
                ' query before the payment rows are appended.
                .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .AddNew

                ' The first payment row goes on C_contoCp, with no contact and the base project.
                .Fields("idContatto").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("dataTransazione").Value = Databusta.Text
                .Fields("dataFattura").Value = Databusta.Text
                'Reporting 
                If Len("Pag." & collaboratore & "  " & DcContatti.Text) < 61 Then
                    .Fields("Description").Value = "Pag." & collaboratore & " " & DataReport.Text
                Else
                    .Fields("Description").Value = Mid("Pag." & collaboratore & " " & DataReport.Text, 1, 60)
                End If


                .Fields("Ref_Nr").Value = Ref_Nr.Text

                If Not IsDBNull(NrPr.Text) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If


                ' C_contoCp was tested with IsNt above, so this row is only reached when that test
                ' found it set.
                .Fields("idconto").Value = C_contoCp
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)
                .Fields("idprogetto").Value = Id_Progetto_Base
                .Fields("DataReport").Value = DataReport.Text

                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0

                ' The rules match the net-pay row: C_Valuta above 1001 goes through the importo
                ' fields and Cambio, and Credito picks deposits. Example: Acconti 300, C_Valuta
                ' 1002 and Credito give importodepositi 300 on C_contoCp. The text of Acconti is
                ' assigned to the field directly, without the + 0D conversion.
                If C_Valuta > 1001 Then

                    If Combo1.Text = "Credito" Then
                        .Fields("importodepositi").Value = Acconti.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = Acconti.Text

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    ' These two calls repeat the conversion made inside each branch on the same
                    ' importo values, so the euro fields end the same.
                    .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                Else
                    ' For a C_Valuta of 1001 or lower, Acconti goes straight to a euro field:
                    ' eurodepositi for Credito, and europrelievi otherwise.
                    If Combo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = Acconti.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0
                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Acconti.Text
                    End If
                End If

                'FIX Valori Errati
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

                .Fields("IdValuta").Value = C_Valuta


                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With

                ' This saves the first half of the payment pair. The second half below, on the
                ' contact's account, takes the opposite side.
                Cn_rcd1Update(rrcd4)



                ' ALLA CASSA

                .AddNew

                ' In the second payment row, idContatto is set to 0 now and replaced by C_Contatto
                ' further down, before the account is read from it.
                .Fields("idContatto").Value = 0

                .Fields("Correzione").Value = 0

                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("idprogetto").Value = Id_Progetto_Base
                .Fields("dataTransazione").Value = Databusta.Text
                .Fields("dataFattura").Value = Databusta.Text

                .Fields("DataReport").Value = DataReport.Text

                If Len("Pag." & collaboratore & " " & Databusta.Text) < 61 Then
                    .Fields("Description").Value = "Pag." & collaboratore & " " & DataReport.Text
                Else
                    .Fields("Description").Value = Mid("Pag." & collaboratore & " " & DataReport.Text, 1, 60)
                End If

                .Fields("Ref_Nr").Value = ""

                If Not IsDBNull(NrPr.Text) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If

                .Fields("idContatto").Value = C_Contatto

                ' IdContoRiLeggi gives the contact's account again, the same lookup the net-pay
                ' row used, so the payment lands on the account that took the net pay.
                C_Conto = IdContoRiLeggi(.Fields("idContatto").value)

                .Fields("idconto").Value = C_Conto

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)

                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0

                ' The sides are the reverse of the first payment row. Example: Acconti 300,
                ' C_Valuta 1001 and Credito give C_contoCp eurodepositi 300 and the contact's
                ' account europrelievi 300, both under the payment number.
                If C_Valuta > 1001 Then
                    If Combo1.Text = "Credito" Then
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = Acconti.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("importodepositi").Value = Acconti.Text
                        .Fields("importoprelievi").Value = 0

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                Else
                    ' For C_Valuta of 1001 or lower, Credito puts Acconti on europrelievi here,
                    ' the side opposite the C_contoCp row.
                    If Combo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Acconti.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0
                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = Acconti.Text
                        .Fields("europrelievi").Value = 0
                    End If
                End If

                'FIX Valori Errati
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


                .Fields("IdValuta").Value = C_Valuta

                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                On Error Resume Next
                ' The badge comes from F_Badge for the contact when the contact's account uses
                ' one.
                If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With

                ' This saves the contact side of the payment pair, the last row under the payment
                ' number.
                Cn_rcd1Update(rrcd4)
            End With

            ' Close_rrcd runs before the payment number is passed to P_AggiornaLoco and
            ' P_AggiornaNrPr; the first group's number was handled earlier.
            Close_rrcd()
            P_AggiornaLoco(iii, Id_SedeGlobale)
            P_AggiornaNrPr(iii, Id_SedeGlobale)
        End If

        ' The advance pair needs both an Advance amount and an account from F_AnticipiEspatriati,
        ' which is called again below to fill idconto. This block runs whether or not the payment
        ' group ran.
        If IsNt(Advance.Text) = False And IsNt(F_AnticipiEspatriati()) = False Then

            AggiornaProgressivoPrimaNota(iii)
            ' A third number from AggiornaProgressivoPrimaNota, shown in N_Advance, groups the two
            ' advance rows.
            N_Advance.Text = iii
            With rrcd4

                ' rrcd4 is opened again with the query kept in TblOutput.
                .Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                .AddNew

                ' No idContatto is written on this first advance row.
                .Fields("Correzione").Value = 0
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                .Fields("dataTransazione").Value = Databusta.Text
                .Fields("dataFattura").Value = Databusta.Text

                ' The description joins Advance, the contact name and CampoDes, not the report
                ' date. Example: the 8-character prefix, a 30-character name and a 25-character
                ' CampoDes make 8+30+1+25 = 64, which Mid cuts to 60.
                If Len("Advance " & collaboratore & " " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Advance " & collaboratore & " " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Advance " & collaboratore & " " & CampoDes.Text, 1, 60)
                End If

                .Fields("Ref_Nr").Value = Ref_Nr.Text

                If Not IsDBNull(NrPr.Text) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If

                ' The account comes from F_AnticipiEspatriati, with the base project as
                ' idprogetto.
                .Fields("idconto").Value = F_AnticipiEspatriati()
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)
                .Fields("idprogetto").Value = Id_Progetto_Base
                .Fields("DataReport").Value = DataReport.Text


                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0

                ' Credito puts the advance on the deposit side of the advance account. Example:
                ' Advance 500, C_Valuta 1001 and Debito give europrelievi 500 here.
                If C_Valuta > 1001 Then
                    If Combo1.Text = "Credito" Then
                        .Fields("importodepositi").Value = Advance.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = Advance.Text

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                    ' The conversion is repeated on unchanged importo values, giving the same euro
                    ' amounts.
                    .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                    .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                Else
                    If Combo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = Advance.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0
                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Advance.Text
                    End If
                End If

                'FIX Valori Errati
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

                ' No badge is set on this first advance row; only the contact's row below gets
                ' one.
                .Fields("IdValuta").Value = C_Valuta
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With

                ' This saves the advance-account half of the pair before the contact half is
                ' started with AddNew.
                Cn_rcd1Update(rrcd4)

                ' alla cassa

                .AddNew
                ' The second advance row goes on the contact's account and takes the side opposite
                ' the advance account.
                .Fields("Correzione").Value = 0
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("IdSedeCompetenza").Value = C_SedeCompetenza

                .Fields("idprogetto").Value = Id_Progetto_Base
                .Fields("dataTransazione").Value = Databusta.Text
                .Fields("dataFattura").Value = Databusta.Text

                .Fields("DataReport").Value = DataReport.Text

                ' The description is Pag. plus the name and CampoDes, with the same prefix as the
                ' payment rows.
                If Len("Pag." & collaboratore & " " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag." & collaboratore & " " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag." & collaboratore & " " & CampoDes.Text, 1, 60)
                End If

                .Fields("Ref_Nr").Value = Ref_Nr.Text

                If Not IsDBNull(NrPr.Text) Then
                    .Fields("NrPr").Value = NrPr.Text
                End If

                ' The contact's account is read again through IdContoRiLeggi, and C_Conto is
                ' overwritten with the same lookup.
                .Fields("idContatto").Value = C_Contatto
                C_Conto = IdContoRiLeggi(.Fields("idContatto").value)

                .Fields("idconto").Value = C_Conto

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").value)

                ' This row takes its badge from N_Badge, while the net-pay and payment rows call
                ' F_Badge for the contact.
                If F_UsaBadge(.Fields("idconto").value) Then .Fields("Badge").Value = N_Badge

                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0

                ' Example: Advance 500, C_Valuta 1001 and Debito put europrelievi 500 on the
                ' advance account and eurodepositi 500 here. The pair therefore sums to zero
                ' across both accounts.
                If C_Valuta > 1001 Then

                    If Combo1.Text = "Credito" Then
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = Advance.Text
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)

                    Else
                        .Fields("europrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("importodepositi").Value = Advance.Text
                        .Fields("importoprelievi").Value = 0

                        .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").value, DataReport.Text)
                        .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").value, DataReport.Text)
                    End If
                Else
                    If Combo1.Text = "Credito" Then
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = Advance.Text
                        .Fields("importoprelievi").Value = 0
                        .Fields("importodepositi").Value = 0
                    Else
                        .Fields("importodepositi").Value = 0
                        .Fields("importoprelievi").Value = 0
                        .Fields("eurodepositi").Value = Advance.Text
                        .Fields("europrelievi").Value = 0
                    End If
                End If

                'FIX Valori Errati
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


                ' IdValuta is written before the 1001 check below, which reads it back from the
                ' record.
                .Fields("IdValuta").Value = C_Valuta


                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                With rrcd4
                    .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                    .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                    .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                End With

                ' This saves the contact side of the advance pair.
                Cn_rcd1Update(rrcd4)

            End With

            ' This closes rrcd4 and passes the advance number to P_AggiornaLoco and
            ' P_AggiornaNrPr; Close_rrcd still runs below.
            rrcd4.Close()
            P_AggiornaLoco(iii, Id_SedeGlobale)
            P_AggiornaNrPr(iii, Id_SedeGlobale)
        End If


' Both the payment and advance blocks fall through to this label, so Close_rrcd runs once more
' before the sub leaves.
Uscita:
        Close_rrcd()
        Exit Sub
        Resume Uscita

    End Sub

End Class
