' Rebuilds a separate ledger transaction, Nr_ContatorePdGC, from the source transaction
' Nr_ContatorePd. Each partitadoppiaintra line of the source that is booked on account IdContoiva
' is copied into partitadoppia, with the description "IVA A Debito" plus the selected period. The
' net of those copies is then offset by one or two counter lines. When IsNothing.IsNt does not
' report it empty, the counter line carries GIVA, the sum of lines whose VAT treatment type is 97
' to 99, and a rounded difference line follows; otherwise the whole net total is booked in one
' line. All work goes through form-level state: the connection cn, the shared sql text, the site
' Sede_Passaggio, and two recordsets opened and closed in turn, rrcd0 for reading and rrcd4 for
' appending. Once every line is written, the target transaction number and site are passed to four
' follow-up routines.
Imports System.Management
Imports ADODB


Partial Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects Nr_ContatorePd and IdContoiva to be set and rrcd0 and rrcd4 to be closed on entry,
    ''' because ADO raises an error when Open is called on a recordset that is already open.
    ''' </summary>
    Private Sub Addebita_IvaIntra()
        ' Until the first copy loop switches handlers, any error jumps to L1, which reports it and
        ' resumes at the next statement.
        On Error GoTo L1
        ' Running net of the copied lines, withdrawals minus deposits in euro. For example, one
        ' copy with EuroPrelievi 122 and another with EuroDepositi 22 give 100.
        Dim Totaledaaddebitare As Double = 0
        Dim GIVA As Double = 0
        Dim Iva As Double = 0
        Dim IvaInv As Double = 0
        Dim importiire As Double = 0
        ' Used as Description on every line written. The text is cut to 60 characters, and the
        ' prefix takes 13 of them, so a combo text longer than 47 characters is trimmed.
        Dim Mese As String = "IVA A Debito " & DataCombo2.Text
        Mese = Strings.Left(Mese, 60)

        ' With no target number yet, a new one is drawn. Otherwise the target transaction already
        ' exists, and its old partitadoppia lines are deleted so the rebuilt set replaces them
        ' instead of adding to them.
        If IsNothing.IsNt(Nr_ContatorePdGC) Then
L0:
            ' Repeated through L0, and the loop exits only once IsNothing.IsNt no longer reports
            ' Nr_ContatorePdGC as empty.
            ErrorHandling.AggiornaProgressivoPrimaNotaserie(Nr_ContatorePdGC)
            ' The site is taken from Identificasede only on this path. When an existing
            ' transaction is rewritten, the current Sede_Passaggio is used both for the delete and
            ' for every line written.
            Sede_Passaggio = Identificasede.Id_SedeGlobale
            If IsNothing.IsNt(Nr_ContatorePdGC) Then
                GoTo L0
            End If

        Else
            ' Deletes by transaction number and site together, so lines with the same number at
            ' other sites are left alone.
            TblOutput = " delete  From partitadoppia"
            TblOutput = TblOutput + " where NumeroTransazione = " & Nr_ContatorePdGC
            TblOutput = TblOutput + " and idsede = " & Sede_Passaggio
            EseguiSqlComm(TblOutput)
        End If


        ' Source of the copied lines: only the intra lines of the source transaction at this site
        ' that sit on account IdContoiva.
        sql = "Select * from partitadoppiaintra "
        sql = sql & vbCrLf & " where idconto = " & IdContoiva
        sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Opened only as a writable partitadoppia recordset for AddNew; each new row gets its real
        ' transaction number just below.
        rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            rrcd4.AddNew()
            ' si perde i campi non definiti - bisogna scrivere campo per campo
            On Error Resume Next
            rrcd4!numerotransazione = Nr_ContatorePdGC
            rrcd4!idsede = Sede_Passaggio
            rrcd4!ref_nr = Nr_ContatorePd
            If Not IsDBNull(NrPr.Text) Then rrcd4("NrPr") = NrPr.Text
            rrcd4!NumerofatturaAcquisto = Nr_ContatorePd
            rrcd4!idconto = rrcd0!idconto
            ' Group and project are derived from the account through Conto_Collegato and
            ' Progetto_Collegato rather than copied from the source row, unlike in the counter
            ' lines further down.
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!idcontatto = 0
            If Not IsDBNull(rrcd0!idcontatto) Then rrcd4!idcontatto = rrcd0!idcontatto
            rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)
            rrcd4!DataReport = rrcd0!DataReport
            rrcd4!DataTransazione = rrcd0!DataTransazione
            rrcd4!Description = Mese
            rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
            rrcd4!IdValuta = rrcd0!IdValuta
            rrcd4!NumeroTransazioneTemp = 0
            rrcd4!SezIva = 0
            rrcd4!Spunta = False
            rrcd4!Correzione = True
            rrcd4!Definito = True
            rrcd4!Aliquota = 0
            rrcd4!DataFattura = rrcd0!DataFattura
            rrcd4!NumeroFattura = 0
            rrcd4!QuotaDeduzione = 0
            rrcd4!TassoCambio = rrcd0!TassoCambio
            rrcd4!tipoiva = ""
            rrcd4!TraIva = 0
            rrcd4!idsedecompetenza = rrcd0!idsedecompetenza
            rrcd4!idsedeamm = rrcd0!idsedeamm
            If IsDBNull(rrcd0!idcontatto) Then rrcd4!idContatto = 0
            rrcd4!IDPagamento = 0
            rrcd4!EuroDepositi = rrcd0!EuroDepositi
            rrcd4!europrelievi = rrcd0!europrelievi
            rrcd4!ImportoDepositi = rrcd0!ImportoDepositi
            rrcd4!importoprelievi = rrcd0!importoprelievi
            ' Reads the amounts just copied into the new row, so each source line adds its
            ' withdrawals and subtracts its deposits. Under Resume Next a failed read skips the
            ' statement and leaves the total unchanged.
            Totaledaaddebitare = Totaledaaddebitare - rrcd4("Eurodepositi") + rrcd4("EuroPrelievi")
            ' Restores the L1 handler before the badge lookup and the amount conversions.
            On Error GoTo L1
            ' The badge is read from the contatti row of C_Contatto, not from the line's own
            ' idcontatto.
            If F_UsaBadge(rrcd4!idconto) Then
                rrcd4!Badge = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
            End If
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            ' For currency id 1001 the currency columns are overwritten with the euro amounts, so
            ' both pairs hold the same figures.
            If rrcd4!IdValuta = 1001 Then
                rrcd4!ImportoDepositi = rrcd4!EuroDepositi
                rrcd4!importoprelievi = rrcd4!europrelievi
            End If
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            ' The reporting columns scale the currency amounts by C_TassoRend, and TassoReport
            ' stores its reciprocal. With C_TassoRend 2 and ImportoDepositi 50, Darerendiconto is
            ' 100 and TassoReport is 0.5.
            rrcd4!Darerendiconto = rrcd4!ImportoDepositi * C_TassoRend
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * C_TassoRend
            rrcd4!IsoValuta = C_valRend
            rrcd4!TassoReport = 1 / C_TassoRend
            rrcd4.Update()

            ' Each source row gets one AddNew before the cursor moves on.
            rrcd0.MoveNext()
        Loop
        ' Both recordsets are closed here because the same variables are reopened by every later
        ' query.
        rrcd4.Close()
        rrcd0.Close()

        sql = "Select * from partitadoppiaintra "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
        sql = sql & vbCrLf & " AND TraIva = 1"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            Iva = Iva + rrcd0!EuroDepositi - rrcd0!EuroPrelievi
        End If
        rrcd0.Close()

        sql = "Select * from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
        sql = sql & vbCrLf & " AND TraIva = 1"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            IvaInv = IvaInv - rrcd0!EuroDepositi + rrcd0!EuroPrelievi
        End If
        rrcd0.Close()

        GIVA = 0
        ' Sums deposits minus withdrawals over lines whose VAT treatment type is 97 to 99. Like
        ' the other queries it is limited to the current site.
        sql = "Select Sum(EuroDepositi-Europrelievi) as Iva from partitadoppia INNER JOIN  IvaTrattamento ON partitadoppia.TraIva = IvaTrattamento.IdAutoNumber "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IvaTrattamento.Tipo Between 97 and 99 "
        sql = sql & vbCrLf & " AND partitadoppia.idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Sum over no matching rows returns one row holding NULL, so the DBNull check keeps GIVA
        ' at 0 in that case.
        If Not rrcd0.EOF AndAlso Not IsDBNull(rrcd0!Iva) Then
            GIVA = rrcd0!Iva
        End If
        rrcd0.Close()

        ' The amount left after GIVA, rounded to cents. For example, Totaledaaddebitare 122.40 and
        ' GIVA 22.10 give 100.30. Math.Round without a mode rounds halves to the nearest even
        ' cent.
        importiire = Totaledaaddebitare - GIVA
        importiire = Math.Round(importiire, 2)

        ' Chooses the counter line. When GIVA is not reported empty, one line carries GIVA on the
        ' account of the source transaction's TraIva = 1 line. Otherwise one line carries the
        ' whole Totaledaaddebitare on the account picked by the query in the Else branch.
        If IsNothing.IsNt(GIVA) = False Then

            ' The first TraIva = 1 line of the source transaction supplies the account, dates and
            ' currency of the GIVA line. When no such line exists, no GIVA line is written.
            sql = "Select * from partitadoppia "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
            sql = sql & vbCrLf & " AND TraIva = 1"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                rrcd4.AddNew()
                ' si perde i campi non definiti - bisogna scrivere campo per campo
                On Error Resume Next
                rrcd4!numerotransazione = Nr_ContatorePdGC
                rrcd4!idsede = Sede_Passaggio
                rrcd4!ref_nr = Nr_ContatorePd
                If Not IsDBNull(NrPr.Text) Then rrcd4("NrPr") = NrPr.Text
                rrcd4!NumerofatturaAcquisto = Nr_ContatorePd
                rrcd4!idconto = rrcd0!idconto
                ' Here group and project are copied from the source line instead of being derived
                ' from the account.
                rrcd4!IdGruppo = rrcd0!IdGruppo
                rrcd4!idcontatto = 0
                If Not IsDBNull(rrcd0!idcontatto) Then rrcd4!idcontatto = rrcd0!idcontatto
                rrcd4!idprogetto = rrcd0!idprogetto
                rrcd4!DataReport = rrcd0!DataReport
                rrcd4!DataTransazione = rrcd0!DataTransazione
                rrcd4!Description = Mese
                rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
                rrcd4!IdValuta = rrcd0!IdValuta
                rrcd4!NumeroTransazioneTemp = 0
                rrcd4!SezIva = 0
                rrcd4!Spunta = False
                rrcd4!Correzione = True
                rrcd4!Definito = True
                rrcd4!Aliquota = 0
                rrcd4!DataFattura = rrcd0!DataFattura
                rrcd4!NumeroFattura = 0
                rrcd4!QuotaDeduzione = 0
                rrcd4!TassoCambio = rrcd0!TassoCambio
                rrcd4!tipoiva = ""
                rrcd4!TraIva = 0
                rrcd4!idsedecompetenza = rrcd0!idsedecompetenza
                rrcd4!idsedeamm = rrcd0!idsedeamm
                rrcd4!IDPagamento = 0
                ' GIVA goes into the deposit columns first; the sign checks below move a negative
                ' value to the withdrawal side.
                rrcd4!eurodepositi = GIVA
                rrcd4!europrelievi = 0
                rrcd4!ImportoDepositi = GIVA
                rrcd4!importoprelievi = 0
                ' Normalises signs so no column stays negative: a negative deposit becomes a
                ' positive withdrawal of the same size. For example, GIVA -15 ends as eurodepositi
                ' 0 and europrelievi 15. The withdrawal checks run first and find 0, since
                ' withdrawals were just set to 0.
                If rrcd4!europrelievi < 0 Then
                    rrcd4!eurodepositi = rrcd4!europrelievi * -1
                    rrcd4!europrelievi = 0
                End If
                If rrcd4!eurodepositi < 0 Then
                    rrcd4!europrelievi = rrcd4!eurodepositi * -1
                    rrcd4!eurodepositi = 0
                End If
                If rrcd4!importoprelievi < 0 Then
                    rrcd4!ImportoDepositi = rrcd4!importoprelievi * -1
                    rrcd4!importoprelievi = 0
                End If
                If rrcd4!ImportoDepositi < 0 Then
                    rrcd4!importoprelievi = rrcd4!ImportoDepositi * -1
                    rrcd4!ImportoDepositi = 0
                End If

                If F_UsaBadge(rrcd4!idconto) Then
                    rrcd4!Badge = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
                End If
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!ImportoDepositi = rrcd4!EuroDepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                rrcd4!Darerendiconto = rrcd4!ImportoDepositi * C_TassoRend
                rrcd4!AvereRendiconto = rrcd4!importoprelievi * C_TassoRend
                rrcd4!IsoValuta = C_valRend
                rrcd4!TassoReport = 1 / C_TassoRend
                rrcd4.Update()

            End If


        Else
            ' Picks the line that carries the counter entry. The EXISTS test is true for every
            ' line of the source transaction as soon as any of its lines sits on an account with
            ' idMastro 4 or 1, so it filters whole transactions, not single lines. Lines with
            ' TraIva = 1 are excluded.
            sql = "Select * from partitadoppia "
            sql = sql & vbCrLf & " where EXISTS (Select conti.idconto From Partitadoppia B INNER JOIN Conti on Conti.idconto=b.Idconto"
            sql = sql & vbCrLf & " WHERE B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " AND B.Numerotransazione =partitadoppia.Numerotransazione"
            sql = sql & vbCrLf & " AND (Conti.idMastro = 4 OR Conti.idMastro = 1))"
            sql = sql & vbCrLf & " AND NOT TraIva = 1"
            sql = sql & vbCrLf & " AND partitadoppia.idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " AND partitadoppia.Numerotransazione =" & Nr_ContatorePd
            ' Descending order makes the first row the line with the largest euro deposit, with
            ' ties going to the largest withdrawal; only that first row is used.
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " Eurodepositi DESC"
            sql = sql & vbCrLf & " , EuroPrelievi Desc"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                rrcd4.AddNew()
                ' si perde i campi non definiti - bisogna scrivere campo per campo
                On Error Resume Next
                rrcd4!numerotransazione = Nr_ContatorePdGC
                rrcd4!idsede = Sede_Passaggio
                rrcd4!ref_nr = Nr_ContatorePd
                If Not IsDBNull(NrPr.Text) Then rrcd4("NrPr") = NrPr.Text
                rrcd4!NumerofatturaAcquisto = Nr_ContatorePd
                rrcd4!idconto = rrcd0!idconto
                rrcd4!IdGruppo = rrcd0!IdGruppo
                rrcd4!idcontatto = 0
                If Not IsDBNull(rrcd0!idcontatto) Then rrcd4!idcontatto = rrcd0!idcontatto
                rrcd4!idprogetto = rrcd0!idprogetto
                rrcd4!DataReport = rrcd0!DataReport
                rrcd4!DataTransazione = rrcd0!DataTransazione
                rrcd4!Description = Mese
                rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
                rrcd4!IdValuta = rrcd0!IdValuta
                rrcd4!NumeroTransazioneTemp = 0
                rrcd4!SezIva = 0
                rrcd4!Spunta = False
                rrcd4!Correzione = True
                rrcd4!Definito = True
                rrcd4!Aliquota = 0
                rrcd4!DataFattura = rrcd0!DataFattura
                rrcd4!NumeroFattura = 0
                rrcd4!QuotaDeduzione = 0
                rrcd4!TassoCambio = rrcd0!TassoCambio
                rrcd4!tipoiva = ""
                rrcd4!TraIva = 0
                rrcd4!idsedecompetenza = rrcd0!idsedecompetenza
                rrcd4!idsedeamm = rrcd0!idsedeamm

                rrcd4!IDPagamento = 0
                ' Totaledaaddebitare is withdrawals minus deposits of the copies, so booking it as
                ' a deposit makes both sides equal. A negative total lands on the withdrawal side
                ' after the sign checks.
                rrcd4!eurodepositi = Totaledaaddebitare
                rrcd4!europrelievi = 0
                rrcd4!ImportoDepositi = Totaledaaddebitare
                rrcd4!importoprelievi = 0
                If rrcd4!europrelievi < 0 Then
                    rrcd4!eurodepositi = rrcd4!europrelievi * -1
                    rrcd4!europrelievi = 0
                End If
                If rrcd4!eurodepositi < 0 Then
                    rrcd4!europrelievi = rrcd4!eurodepositi * -1
                    rrcd4!eurodepositi = 0
                End If
                If rrcd4!importoprelievi < 0 Then
                    rrcd4!ImportoDepositi = rrcd4!importoprelievi * -1
                    rrcd4!importoprelievi = 0
                End If
                If rrcd4!ImportoDepositi < 0 Then
                    rrcd4!importoprelievi = rrcd4!ImportoDepositi * -1
                    rrcd4!ImportoDepositi = 0
                End If

                If F_UsaBadge(rrcd4!idconto) Then
                    rrcd4!Badge = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
                End If
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!ImportoDepositi = rrcd4!EuroDepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                rrcd4!Darerendiconto = rrcd4!ImportoDepositi * C_TassoRend
                rrcd4!AvereRendiconto = rrcd4!importoprelievi * C_TassoRend
                rrcd4!IsoValuta = C_valRend
                rrcd4!TassoReport = 1 / C_TassoRend
                rrcd4.Update()
            End If
        End If
        ' Closed on both branches, including when the chosen query returned no rows and nothing
        ' was written.
        rrcd0.Close()
        rrcd4.Close()


        ' The rounding line is written only when GIVA is set and the rounded amount differs from
        ' Totaledaaddebitare; otherwise the whole total is already booked.
        If Not (IsNothing.IsNt(importiire) = True) And (Not importiire = Totaledaaddebitare) And Not IsNothing.IsNt(GIVA) Then

            ' Restores the L1 handler after the Resume Next of the branches above. This block has
            ' no Resume Next, so a failing field assignment here goes to L1.
            On Error GoTo L1
            ' Same line selection as the Else branch, so the difference is booked on the account
            ' of the source line with the largest deposit.
            sql = "Select * from partitadoppia "
            sql = sql & vbCrLf & " where EXISTS (Select conti.idconto From Partitadoppia B INNER JOIN Conti on Conti.idconto=b.Idconto"
            sql = sql & vbCrLf & " WHERE B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " AND B.Numerotransazione =partitadoppia.Numerotransazione"
            sql = sql & vbCrLf & " AND (Conti.idMastro = 4 OR Conti.idMastro = 1))"
            sql = sql & vbCrLf & " AND NOT TraIva = 1"
            sql = sql & vbCrLf & " AND partitadoppia.idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " AND partitadoppia.Numerotransazione =" & Nr_ContatorePd
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " Eurodepositi DESC"
            sql = sql & vbCrLf & " , EuroPrelievi Desc"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                rrcd4.AddNew()
                rrcd4!numerotransazione = Nr_ContatorePdGC
                rrcd4!idsede = Sede_Passaggio
                rrcd4!ref_nr = Nr_ContatorePd
                If Not IsDBNull(NrPr.Text) Then rrcd4("NrPr") = NrPr.Text
                rrcd4!NumerofatturaAcquisto = Nr_ContatorePd
                rrcd4!idconto = rrcd0!idconto
                rrcd4!IdGruppo = rrcd0!IdGruppo
                rrcd4!idcontatto = 0
                If Not IsDBNull(rrcd0!idcontatto) Then rrcd4!idcontatto = rrcd0!idcontatto
                rrcd4!idprogetto = rrcd0!idprogetto
                rrcd4!DataReport = rrcd0!DataReport
                rrcd4!DataTransazione = rrcd0!DataTransazione
                rrcd4!Description = Mese
                rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
                rrcd4!IdValuta = rrcd0!IdValuta
                rrcd4!NumeroTransazioneTemp = 0
                rrcd4!SezIva = 0
                rrcd4!Spunta = False
                rrcd4!Correzione = True
                rrcd4!Definito = True
                rrcd4!Aliquota = 0
                rrcd4!DataFattura = rrcd0!DataFattura
                rrcd4!NumeroFattura = 0
                rrcd4!QuotaDeduzione = 0
                rrcd4!TassoCambio = rrcd0!TassoCambio
                rrcd4!tipoiva = ""
                rrcd4!TraIva = 0
                rrcd4!idsedecompetenza = rrcd0!idsedecompetenza
                rrcd4!idsedeamm = rrcd0!idsedeamm
                rrcd4!IDPagamento = 0
                ' importiire is the part of the total not covered by the GIVA line. For example,
                ' GIVA 22.10 plus importiire 100.30 make the 122.40 total.
                rrcd4!eurodepositi = importiire
                rrcd4!europrelievi = 0
                rrcd4!ImportoDepositi = importiire
                rrcd4!importoprelievi = 0
                If rrcd4!europrelievi < 0 Then
                    rrcd4!eurodepositi = rrcd4!europrelievi * -1
                    rrcd4!europrelievi = 0
                End If
                If rrcd4!eurodepositi < 0 Then
                    rrcd4!europrelievi = rrcd4!eurodepositi * -1
                    rrcd4!eurodepositi = 0
                End If
                If rrcd4!importoprelievi < 0 Then
                    rrcd4!ImportoDepositi = rrcd4!importoprelievi * -1
                    rrcd4!importoprelievi = 0
                End If
                If rrcd4!ImportoDepositi < 0 Then
                    rrcd4!importoprelievi = rrcd4!ImportoDepositi * -1
                    rrcd4!ImportoDepositi = 0
                End If
                If F_UsaBadge(rrcd4!idconto) Then
                    rrcd4!Badge = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
                End If
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!ImportoDepositi = rrcd4!EuroDepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                rrcd4!Darerendiconto = rrcd4!ImportoDepositi * C_TassoRend
                rrcd4!AvereRendiconto = rrcd4!importoprelievi * C_TassoRend
                rrcd4!IsoValuta = C_valRend
                rrcd4!TassoReport = 1 / C_TassoRend
                rrcd4.Update()
            End If
        End If

        ' The recordsets are open here only if the difference block above opened them, so each one
        ' is closed only when its State shows it open.
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        If rrcd4.State <> ObjectStateEnum.adStateClosed Then rrcd4.Close()

        ' These routines receive the target transaction number and site only after every line
        ' above has been written.
        P_AggiornaLoco(Nr_ContatorePdGC, Sede_Passaggio)
        Funzioni_leggi_conto_fornitori.P_AggiornaNrPr(Nr_ContatorePdGC, Sede_Passaggio)
        AggiornaScadenziari(Nr_ContatorePdGC, Sede_Passaggio, False)
        CheckDifferenceReportNTransazione(Nr_ContatorePdGC, Sede_Passaggio)

        Exit Sub
' Shows the error text and passes the current sql text to SalvaInTxtComando; that text is the most
' recently built query.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Continues with the statement after the one that failed, so the method carries on instead
        ' of stopping at the first error.
        Resume Next


    End Sub


End Class
