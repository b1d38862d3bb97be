' Records a donor income received locally as two numbered double-entry groups in PartitaDoppia,
' then links the two numbers in a row of partitadoppiaCollegate. Date, description and amounts
' come from I_PD_Fondi, and currency, contact, project and site come from module-level values.
' Each row is built in the shared recordset rrcd4 and written with Update before the next AddNew.
' The first group posts the loco-donor income account against PD_ContoBanca, plus a second pair
' when a separate income account exists; the second group posts IDLC_ContoTransfers against
' PD_Cinvio. The exchange rate and ISO code are looked up once and reused for every row, and an
' error skips the remaining rows but still runs the number message, P_AggiornaLoco and the link
' row.
Partial Module I_PD_FondiContab

    ''' <summary>
    ''' Expects rrcd4 and rrcd3 to be closed on entry, because each is opened here without a check,
    ''' and expects the form's date and amount boxes to hold text the fields can convert. Every row
    ''' of one group shares the same numerotransazione. Nothing in this sub removes rows already
    ''' written by an earlier Update when a later step fails.
    ''' </summary>
    Public Sub IDLLggIncassoDonor_Loco()
        Dim IdConto As Double
        Dim Tasso_di_Cambio As Decimal
        Dim IdTasso As Double
        Dim sValuta As String
        Dim Nr As Double
        Dim xN As String

        'Incasso Donor
        'Dare Incassi Donor
        'Avere Contogiroc o contogirom
        TblOutput = "select * from PartitaDoppia where idtransazione = 0"
        ' The recordset is used here only to add rows through AddNew; the filter on idtransazione
        ' is not used to read any existing row, and the keyset cursor with pessimistic locking
        ' lets rows be added and updated through it.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The value left in Nr after this call is the number for every row of the first group, and
        ' it is copied to IDLNumTrIncasso, which the link row reads at the end.
        AggiornaProgressivoPrimaNota(Nr)
        I_PD_Fondi.IDLNumTrIncasso.Text = Nr

        rrcd4.AddNew()
        ' Every row in both groups carries this same fixed project id.
        rrcd4!idprogetto = 10000001

        rrcd4!dataTransazione = I_PD_Fondi.IDLIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.IDLIddate.Text
        rrcd4!DataReport = I_PD_Fondi.IDLIddate.Text

        rrcd4!Description = I_PD_Fondi.IDLDescription.Text
        rrcd4!Ref_Nr = ""

        ' First leg of the pair: the income account takes the amount on the withdrawal side, and
        ' IdGruppo is looked up from whichever account was just set.
        rrcd4!idconto = F_AvereIntroitiLocoDonor()
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        ' ****************   CONTATTO   *******************
        rrcd4!idContatto = 0
        IdConto = rrcd4!idconto
        ' Contact rule shared by all rows: idContatto stays 0 unless PD_Contatto is set and the
        ' account uses contacts; a badge account then forces contact 0 and stores N_Badge, so the
        ' badge wins when both apply.
        If IsNt(PD_Contatto) = False Then
            If F_UsaContatto(IdConto) = True Then
                rrcd4!idContatto = PD_Contatto
            End If
        End If
        If F_UsaBadge(IdConto) = True Then
            rrcd4!idContatto = 0
            rrcd4!Badge = N_Badge
        End If

        ' ****************   IMPORTO   *******************
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0

        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        ' For currency 1001 the local amount stays 0 here and is later copied from the euro
        ' amount; for any other currency the local amount is the gross and the euro amount is the
        ' net. Example: PD_Val 5, gross 5000, net 250 gives importoprelievi 5000 and europrelievi
        ' 250.
        If PD_Val <> 1001 Then
            rrcd4!importoprelievi = I_PD_Fondi.IDLGrossBirr.Text
        Else
            rrcd4!importoprelievi = 0
        End If
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.IDLNetTransferred.Text
        rrcd4!IdValuta = PD_Val

        ' ****************   CONFERMA', NON CONFERMA   *******************
        rrcd4!Spunta = 0
        ' Each row is saved as definite, with the check, correction and lock flags cleared.
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        rrcd4!idsede = Id_SedeGlobale


        ' ****************   FINE   *******************
        ' ****************   aggiornamento multiplo Valori Occulti   *******************
        rrcd4!numerotransazione = Nr

        rrcd4!idprogettorendiconto = PD_ProgR
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!IdSedeAmm = PD_SedeAmm
        ' From here on, any later field assignment or call that fails jumps to GestisciErrore,
        ' and the row being built is not written by Update.
        On Error GoTo GestisciErrore
        ' Only from here is a handler active; a failure in the steps above, such as amount text
        ' that cannot convert, goes to the caller instead. A negative amount is moved to the other
        ' side as a positive value, separately for local and euro columns: importoprelievi -500
        ' becomes importodepositi 500 and importoprelievi 0.
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = (rrcd4!importodepositi * -1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = (rrcd4!importoprelievi * -1)
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = (rrcd4!eurodepositi * -1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = (rrcd4!europrelievi * -1)
            rrcd4!europrelievi = 0
        End If


        '   Non serve ma non si sa mai
        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!Badge = N_Badge
        End If

        On Error GoTo GestisciErrore
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' Currency 1001 case: the local columns become copies of the euro columns, so a net of
        ' 1000 gives importoprelievi 1000 and europrelievi 1000. This runs after the sign swap, so
        ' the copied values already sit on the correct side.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If


        ' The rate and ISO code are computed once, from this first row's currency, report date and
        ' report project. They are reused unchanged for every later row in both groups, which all
        ' take the same form date, PD_Val and PD_ProgR.
        sValuta = StringaValuta(rrcd4!IdValuta)

        Tasso_di_Cambio = F_TassoRendiconto(sValuta, rrcd4!DataReport, rrcd4!idprogettorendiconto)
        IdTasso = F_ValutaReport(rrcd4!idprogettorendiconto)
        xN = F_ValutaIso(IdTasso)

        ' Report amounts are local amounts times the rate, and TassoCambio holds the inverse. With
        ' a rate of 0.5 and importoprelievi 2000, AvereRendiconto is 1000 and TassoCambio is 2.
        rrcd4!Darerendiconto = rrcd4!importodepositi * Tasso_di_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tasso_di_Cambio
        rrcd4!IsoValuta = xN
        ' TassoCambio stores the inverse of the rate, so a zero rate makes this division fail.
        ' The error then goes to GestisciErrore and this row is not written.
        rrcd4!TassoCambio = 1 / Tasso_di_Cambio

        rrcd4!Dividi = 1

        ' Update writes this row on its own, and the next AddNew reuses the same recordset for the
        ' counter-entry.
        rrcd4.Update()
        '                   FINE ********************************************************************************************
        '                   GIROCONTO
        rrcd4.AddNew()
        rrcd4!IdSedeAmm = PD_SedeAmm
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!idprogetto = 10000001


        rrcd4!dataTransazione = I_PD_Fondi.IDLIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.IDLIddate.Text
        rrcd4!DataReport = I_PD_Fondi.IDLIddate.Text
        rrcd4!IdValuta = PD_Val

        rrcd4!Description = I_PD_Fondi.IDLDescription.Text
        rrcd4!Ref_Nr = ""

        rrcd4!idconto = PD_ContoBanca

        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        ' ****************   CONTATTO   *******************
        rrcd4!idContatto = 0
        IdConto = rrcd4!idconto
        If IsNt(PD_Contatto) = False Then
            If F_UsaContatto(IdConto) = True Then
                rrcd4!idContatto = PD_Contatto
            End If
        End If
        If F_UsaBadge(IdConto) = True Then
            rrcd4!idContatto = 0
            rrcd4!Badge = N_Badge
        End If

        ' ****************   CONFERMA', NON CONFERMA   *******************
        rrcd4!Spunta = 0
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        ' ****************   IMPORTO   *******************
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0

        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        ' Same 1001 rule as the first row, mirrored onto the deposit side.
        If PD_Val <> 1001 Then
            rrcd4!importodepositi = I_PD_Fondi.IDLGrossBirr.Text
        Else
            rrcd4!importodepositi = 0
        End If

        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = I_PD_Fondi.IDLNetTransferred.Text
        rrcd4!europrelievi = 0

        rrcd4!idsede = Id_SedeGlobale
        ' ****************   aggiornamento multiplo Valori Occulti   *******************

        rrcd4!numerotransazione = Nr
        rrcd4!idprogettorendiconto = PD_ProgR

        ' ****************   FINE   *******************
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = (rrcd4!importodepositi * -1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = (rrcd4!importoprelievi * -1)
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = (rrcd4!eurodepositi * -1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = (rrcd4!europrelievi * -1)
            rrcd4!europrelievi = 0
        End If

        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!Badge = N_Badge
        End If

        On Error GoTo GestisciErrore
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If

        ' The report amounts reuse the rate and ISO code found for the first row rather than
        ' looking them up again.
        rrcd4!Darerendiconto = rrcd4!importodepositi * Tasso_di_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tasso_di_Cambio
        rrcd4!IsoValuta = xN
        rrcd4!TassoCambio = 1 / Tasso_di_Cambio

        rrcd4!Dividi = 1

        rrcd4.Update()

        ' A second pair is added only when the loco-donor income account differs from
        ' Id_ContoIntroiti and Id_ContoIntroiti passes IsNt. When the two are the same account,
        ' the group has just the two rows above.
        If F_AvereIntroitiLocoDonor() <> Id_ContoIntroiti() And IsNt(Id_ContoIntroiti()) = False Then
            rrcd4.AddNew()
            rrcd4!idprogetto = 10000001


            rrcd4!dataTransazione = I_PD_Fondi.IDLIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.IDLIddate.Text
            rrcd4!DataReport = I_PD_Fondi.IDLIddate.Text

            rrcd4!Description = I_PD_Fondi.IDLDescription.Text
            rrcd4!Ref_Nr = ""

            ' Withdrawal-side leg on Id_ContoIntroiti, with the same amounts as the first row.
            rrcd4!idconto = Id_ContoIntroiti()

            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

            ' ****************   CONTATTO   *******************
            rrcd4!idContatto = 0
            IdConto = rrcd4!idconto
            If IsNt(PD_Contatto) = False Then
                If F_UsaContatto(IdConto) = True Then
                    rrcd4!idContatto = PD_Contatto
                End If
            End If
            If F_UsaBadge(IdConto) = True Then
                rrcd4!idContatto = 0
                rrcd4!Badge = N_Badge
            End If

            ' ****************   IMPORTO   *******************
            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = 0

            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = 0

            If PD_Val <> 1001 Then
                rrcd4!importoprelievi = I_PD_Fondi.IDLGrossBirr.Text
            Else
                rrcd4!importoprelievi = 0
            End If

            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = I_PD_Fondi.IDLNetTransferred.Text

            rrcd4!IdValuta = PD_Val

            rrcd4!Spunta = 0
            rrcd4!Definito = True
            rrcd4!Correzione = 0
            rrcd4!ReportLocked = 0
            rrcd4!EtsLocked = 0

            rrcd4!idsede = Id_SedeGlobale

            ' ****************   aggiornamento multiplo Valori Occulti   *******************

            rrcd4!numerotransazione = Nr
            rrcd4!idprogettorendiconto = PD_ProgR

            ' ****************   FINE   *******************
            rrcd4!IdSedeCompetenza = PD_SedeCom
            On Error GoTo GestisciErrore
            rrcd4!IdSedeAmm = PD_SedeAmm
            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = (rrcd4!importodepositi * -1)
                rrcd4!importodepositi = 0
            End If
            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = (rrcd4!importoprelievi * -1)
                rrcd4!importoprelievi = 0
            End If

            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = (rrcd4!eurodepositi * -1)
                rrcd4!eurodepositi = 0
            End If
            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = (rrcd4!europrelievi * -1)
                rrcd4!europrelievi = 0
            End If


            On Error GoTo GestisciErrore
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!IdValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If


            rrcd4!Darerendiconto = rrcd4!importodepositi * Tasso_di_Cambio
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tasso_di_Cambio
            rrcd4!IsoValuta = xN
            rrcd4!TassoCambio = 1 / Tasso_di_Cambio

            rrcd4!Dividi = 1

            rrcd4.Update()

            '               CONTO IMPIEGHI
            rrcd4.AddNew()
            rrcd4!idprogetto = 10000001


            rrcd4!dataTransazione = I_PD_Fondi.IDLIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.IDLIddate.Text
            rrcd4!DataReport = I_PD_Fondi.IDLIddate.Text

            rrcd4!Description = I_PD_Fondi.IDLDescription.Text
            rrcd4!Ref_Nr = ""

            ' Deposit-side leg on F_DareIntroitiDonor, balancing the Id_ContoIntroiti row. Here
            ' the sign swap runs before IdValuta is set, which makes no difference because it
            ' touches only the amount columns.
            rrcd4!idconto = F_DareIntroitiDonor()

            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

            ' ****************   CONTATTO   *******************
            rrcd4!idContatto = 0
            IdConto = rrcd4!idconto
            If IsNt(PD_Contatto) = False Then
                If F_UsaContatto(IdConto) = True Then
                    rrcd4!idContatto = PD_Contatto
                End If
            End If
            If F_UsaBadge(IdConto) = True Then
                rrcd4!idContatto = 0
                rrcd4!Badge = N_Badge
            End If

            ' ****************   IMPORTO   *******************
            rrcd4!importodepositi = 0
            rrcd4!importoprelievi = 0

            rrcd4!eurodepositi = 0
            rrcd4!europrelievi = 0
            If PD_Val <> 1001 Then
                rrcd4!importodepositi = I_PD_Fondi.IDLGrossBirr.Text
            Else
                rrcd4!importodepositi = 0
            End If

            rrcd4!europrelievi = 0
            rrcd4!eurodepositi = I_PD_Fondi.IDLNetTransferred.Text

            If rrcd4!importodepositi < 0 Then
                rrcd4!importoprelievi = (rrcd4!importodepositi * -1)
                rrcd4!importodepositi = 0
            End If
            If rrcd4!importoprelievi < 0 Then
                rrcd4!importodepositi = (rrcd4!importoprelievi * -1)
                rrcd4!importoprelievi = 0
            End If
            If rrcd4!eurodepositi < 0 Then
                rrcd4!europrelievi = (rrcd4!eurodepositi * -1)
                rrcd4!eurodepositi = 0
            End If
            If rrcd4!europrelievi < 0 Then
                rrcd4!eurodepositi = (rrcd4!europrelievi * -1)
                rrcd4!europrelievi = 0
            End If

            rrcd4!IdValuta = PD_Val

            ' ****************   CONFERMA', NON CONFERMA   *******************
            rrcd4!Spunta = 0
            rrcd4!Definito = True
            rrcd4!Correzione = 0
            rrcd4!ReportLocked = 0
            rrcd4!EtsLocked = 0

            rrcd4!idsede = Id_SedeGlobale

            ' ****************   aggiornamento multiplo Valori Occulti   *******************

            rrcd4!numerotransazione = Nr
            rrcd4!idprogettorendiconto = PD_ProgR

            ' ****************   FINE   *******************
            rrcd4!IdSedeCompetenza = PD_SedeCom
            On Error GoTo GestisciErrore
            rrcd4!IdSedeAmm = PD_SedeAmm
            If F_UsaBadge(rrcd4!idconto) = True Then
                rrcd4!Badge = N_Badge
            End If

            On Error GoTo GestisciErrore
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!IdValuta = 1001 Then
                rrcd4!importodepositi = rrcd4!eurodepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If


            rrcd4!Darerendiconto = rrcd4!importodepositi * Tasso_di_Cambio
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tasso_di_Cambio
            rrcd4!IsoValuta = xN
            rrcd4!TassoCambio = 1 / Tasso_di_Cambio

            rrcd4!Dividi = 1

            rrcd4.Update()

        End If

        ' The recordset must be closed before it is reopened for the second group. P_AggiornaLoco
        ' gets the first group's number here, while the second group's number is shown and passed
        ' to it after MostraNumero.
        rrcd4.Close()
        MsgBox(S_InfoRcdNr() & Nr)
        P_AggiornaLoco(Nr, Id_SedeGlobale)

        ' A fresh number for the second group. It is put in IDLNumTr before any of its rows is
        ' written, so the link row reads this number even if the group stops partway.
        AggiornaProgressivoPrimaNota(Nr)
        I_PD_Fondi.IDLNumTr.Text = Nr

        'ACCREDITARSI su BancaDoDana di ETS
        'Dare BancaDoDana
        'Avere Incassi Trasferimenti Fondi
        TblOutput = "select * from PartitaDoppia where idtransazione = 0"
        ' Second group: IDLC_ContoTransfers takes the withdrawal side and PD_Cinvio the deposit
        ' side, with the same gross/net split, 1001 rule and sign swap as the first group.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4!IdSedeAmm = PD_SedeAmm
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!idprogetto = 10000001

        rrcd4!dataTransazione = I_PD_Fondi.IDLIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.IDLIddate.Text
        rrcd4!DataReport = I_PD_Fondi.IDLIddate.Text

        rrcd4!Description = I_PD_Fondi.IDLDescription.Text
        rrcd4!Ref_Nr = ""

        rrcd4!idconto = IDLC_ContoTransfers
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        ' ****************   CONTATTO   *******************
        rrcd4!idContatto = 0
        IdConto = rrcd4!idconto
        If IsNt(PD_Contatto) = False Then
            If F_UsaContatto(IdConto) = True Then
                rrcd4!idContatto = PD_Contatto
            End If
        End If
        If F_UsaBadge(IdConto) = True Then
            rrcd4!idContatto = 0
            rrcd4!Badge = N_Badge
        End If

        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0

        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0

        If PD_Val <> 1001 Then
            rrcd4!importoprelievi = I_PD_Fondi.IDLGrossBirr.Text
        Else
            rrcd4!importoprelievi = 0
        End If

        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.IDLNetTransferred.Text
        rrcd4!IdValuta = PD_Val

        ' ****************   CONFERMA', NON CONFERMA   *******************
        rrcd4!Spunta = 0
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0

        rrcd4!idsede = Id_SedeGlobale


        ' ****************   FINE   *******************
        ' ****************   aggiornamento multiplo Valori Occulti   *******************
        rrcd4!numerotransazione = Nr
        rrcd4!idprogettorendiconto = PD_ProgR

        On Error GoTo GestisciErrore
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = (rrcd4!importodepositi * -1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = (rrcd4!importoprelievi * -1)
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = (rrcd4!eurodepositi * -1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = (rrcd4!europrelievi * -1)
            rrcd4!europrelievi = 0
        End If

        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!Badge = N_Badge
        End If

        ' ***************************************************************************************
        On Error GoTo GestisciErrore
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!Darerendiconto = rrcd4!importodepositi * Tasso_di_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tasso_di_Cambio
        rrcd4!IsoValuta = xN
        rrcd4!TassoCambio = 1 / Tasso_di_Cambio

        rrcd4!Dividi = 1

        rrcd4.Update()

        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001

        rrcd4!dataTransazione = I_PD_Fondi.IDLIddate.Text
        rrcd4!dataFattura = I_PD_Fondi.IDLIddate.Text
        rrcd4!DataReport = I_PD_Fondi.IDLIddate.Text
        rrcd4!IdValuta = PD_Val

        rrcd4!Description = I_PD_Fondi.IDLDescription.Text
        rrcd4!Ref_Nr = ""

        ' Deposit-side leg balancing the IDLC_ContoTransfers row, with the same amounts on the
        ' opposite side.
        rrcd4!idconto = PD_Cinvio

        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        ' ****************   CONTATTO   *******************
        rrcd4!idContatto = 0
        IdConto = rrcd4!idconto
        If IsNt(PD_Contatto) = False Then
            If F_UsaContatto(IdConto) = True Then
                rrcd4!idContatto = PD_Contatto
            End If
        End If
        If F_UsaBadge(IdConto) = True Then
            rrcd4!idContatto = 0
            rrcd4!Badge = N_Badge
        End If

        ' ****************   CONFERMA', NON CONFERMA   *******************
        rrcd4!Spunta = 0
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        ' ****************   IMPORTO   *******************
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0

        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0
        If PD_Val <> 1001 Then
            rrcd4!importodepositi = I_PD_Fondi.IDLGrossBirr.Text
        Else
            rrcd4!importodepositi = 0
        End If

        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = I_PD_Fondi.IDLNetTransferred.Text
        rrcd4!europrelievi = 0

        rrcd4!idsede = Id_SedeGlobale
        ' ****************   aggiornamento multiplo Valori Occulti   *******************

        rrcd4!numerotransazione = Nr
        rrcd4!idprogettorendiconto = PD_ProgR
        rrcd4!IdSedeCompetenza = PD_SedeCom
        rrcd4!IdSedeAmm = PD_SedeAmm

        ' ****************   FINE   *******************
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = (rrcd4!importodepositi * -1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = (rrcd4!importoprelievi * -1)
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = (rrcd4!eurodepositi * -1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = (rrcd4!europrelievi * -1)
            rrcd4!europrelievi = 0
        End If

        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!Badge = N_Badge
        End If

        On Error GoTo GestisciErrore
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If

        rrcd4!Darerendiconto = rrcd4!importodepositi * Tasso_di_Cambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tasso_di_Cambio
        rrcd4!IsoValuta = xN
        rrcd4!TassoCambio = 1 / Tasso_di_Cambio

        rrcd4!Dividi = 1

        rrcd4.Update()

        rrcd4.Close()
        I_PD_Fondi.IDLNumTr.Text = Nr

MostraNumero:
        ' Reached by falling through on success, or by Resume from GestisciErrore. From here every
        ' failure is skipped, so the message, P_AggiornaLoco and the link row do not block each
        ' other. Nr holds the second group's number on success, or whichever number was current
        ' when the error hit.
        On Error Resume Next
        MsgBox(S_InfoRcdNr() & Nr)
        P_AggiornaLoco(Nr, Id_SedeGlobale)

        ' Link row for the two groups: numerotransazione takes the first group's number from
        ' IDLNumTrIncasso, and NumeroTransazione1 takes the second group's number from IDLNumTr. A
        ' box that IsNt rejects leaves its column at 0, and NumeroTransazione2 and
        ' NumeroTransazione3 always stay 0.
        sql = "select * from partitadoppiaCollegate where numerotransazione = 0"
        rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd3.AddNew()
        rrcd3!Form = "TransferhqLocoIncassoDonor"
        rrcd3!numerotransazione = 0
        rrcd3!NumeroTransazione1 = 0
        rrcd3!NumeroTransazione2 = 0
        rrcd3!NumeroTransazione3 = 0
        If IsNt(I_PD_Fondi.IDLNumTrIncasso.Text) = False Then
            rrcd3!numerotransazione = I_PD_Fondi.IDLNumTrIncasso.Text
        End If
        If IsNt(I_PD_Fondi.IDLNumTr.Text) = False Then
            rrcd3!NumeroTransazione1 = I_PD_Fondi.IDLNumTr.Text
        End If
        rrcd3!idsede = Id_SedeGlobale

        rrcd3.Update()
        rrcd3.Close()
        Close_rrcd()
        Exit Sub
' Shows the error text, drops the row being built and then resumes at MostraNumero. Remaining
' ledger rows are skipped, but the number message and the link row are still produced.
GestisciErrore:
        MsgBox(Err.Description)
        ' State is checked first because EditMode cannot be read on a closed recordset. AndAlso
        ' skips that read when the error arose while rrcd4 was closed between the two groups, so
        ' the handler itself does not fail, and CancelUpdate runs only while a row is pending.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Resume MostraNumero
    End Sub

End Module
