' Posts one imported electronic invoice as a single double-entry transaction in Partitadoppia,
' reading its data from the per-computer staging table FE_Temp plus NomePc. LggRegistraA first
' obtains a VAT register number and a journal transaction number. It stamps these, the site, the
' payment and one shared reference number onto every staged row. It then adds a counterpart row
' for the document total on the contact's account. For each staged row with a taxable amount it
' adds a taxable row and then zero, one or two VAT rows, chosen by the deductible share. The work
' relies on shared members cn, sql, rrcd0 and rrcd4; after posting it deletes empty or incomplete
' ledger rows and runs the follow-up routines, and any failure jumps to errorHandler.
Partial Public Class ImportaFEIVA_VEN
    Inherits Form
    ''' <summary>
    ''' Expects FE_Temp to be filled and the form inputs to be set: Data, DataDoc and Data_report
    ''' hold the dates, NomeFileImp holds the imported file path, and Sezionale_Iva, Tipoiva,
    ''' C_Pagamento, C_Contatto and C_NomeSocietà identify the register, payment and counterpart.
    ''' DataDoc must also convert with CDate, because the exchange rate lookup further down depends
    ''' on it.
    ''' </summary>
    Private Sub LggRegistraA()
        ' VAT register number, filled in by AggiornaProgressivoIva and copied into every staged
        ' row as numerofatturaIVA.
        Dim TransSum As Double
        ' Journal transaction number shared by the header row and every detail row of this
        ' document.
        Dim NumTransA As Long
        ' Amount of the ledger row being built; as a Decimal it keeps the cents of taxable, VAT
        ' and split amounts.
        Dim TaxTotal As Decimal
        ' Numero of the first staged row that has a company name, later written to all staged rows
        ' as the one document reference.
        Dim RifNumerio As String
        ' Ends up as the imported file name without its folders, at most 40 characters, and is
        ' stored in Ref_Nr of every row.
        Dim D As String


        On Error GoTo errorHandler
        ' Id_SedeGlobale is written into FE_Temp and into every ledger row, so it is loaded first
        ' when it is not yet set.
        If IsNt(Identificasede.Id_SedeGlobale) = True Then
            Call Identificasede.IdSedeGlobal()
        End If
        ' Without a VAT register number (no such VAT section, or a type it does not number) the
        ' posting ends here, before any ledger row is written.
        Call AggiornaProgressivoIva(Sezionale_Iva, Tipoiva, TransSum)
        If IsNt(TransSum) = True Then
            MsgBox("Numero IVA non assegnato: controllare sezionale e tipo IVA")
            Exit Sub
        End If
        ' Failures in the numbering and the temp-table updates go to the error handler.
        On Error GoTo errorHandler
        'UPDATE DEL NUMERO PROGRESSIVO DI REGISTRAZIONE
        Call EseguiSqlComm("Update  FE_Temp" & NomePc & "  set numerofatturaIVA = " & TransSum)

        ' NumTransA, as left by this call, is the transaction number for all rows below; the
        ' message shows it before any ledger row exists, so the user sees it even if posting stops
        ' later.
        Call AggiornaProgressivoPrimaNota(NumTransA)
        MsgBox("Num. Reg. " & NumTransA)

        'Modifica dei dati inseriti nella tabella vuota ma già in partita doppia
        sql = " UPDATE FE_Temp" & NomePc & " SET NumeroTransazione =" & NumTransA & ", IdSede = " & Id_SedeGlobale

        ' Tags every staged row, not only the ones posted later, with the transaction number and
        ' site.
        cn.Execute(sql)
        ' Detail rows read idPagamento back from FE_Temp, so this update is what gives them
        ' C_Pagamento.
        sql = " UPDATE FE_Temp" & NomePc & " SET idPagamento =" & C_Pagamento

        cn.Execute(sql)
        ' Keeps the number in a member outside this procedure, so other code can find the posted
        ' transaction.
        N_transizioneRipartita = NumTransA

        ' Close_rrcd runs before rrcd0 is reopened, because ADO raises an error when Open is
        ' called on a recordset that is still open.
        Call Close_rrcd()
        On Error GoTo errorHandler
        sql = " Select "
        sql = sql & vbNewLine & " *"
        sql = sql & vbNewLine & " FROM FE_Temp" & NomePc & " As F"
        ' Only rows carrying a company name are read here; the first by ID supplies the reference
        ' number, the description and the header row's values.
        sql = sql & vbNewLine & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbNewLine & " ORDER BY ID"

        ' Keyset cursor with pessimistic locking. If no company row is found, the procedure
        ' returns here; the VAT and transaction numbers assigned above stay assigned and no ledger
        ' row is written.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If

        'dal Numero della Prima Fattura  si arca una trasazione
        RifNumerio = rrcd0.Fields("Numero").Value
        ' Closed after reading so that the reopen below sees the unified Numero.
        rrcd0.Close()

        ' Applies the first row's number to every staged row. For example, with 'A12' on the first
        ' company row, every row, including item rows, then carries 'A12'.
        sql = " UPDATE FE_Temp" & NomePc & " SET Numero ='" & Apostrofo(RifNumerio) & "'"

        cn.Execute(sql)
        sql = " Select "
        sql = sql & vbNewLine & " *"
        sql = sql & vbNewLine & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbNewLine & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbNewLine & " ORDER BY ID"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' A Causale on the first company row wins. Otherwise the text is built from company,
        ' number and document date; for example, company Alfa and number 12 give "Alfa Fatt.12 "
        ' followed by DataDoc. Either result is cut to 60 characters.
        If IsNt(rrcd0.Fields("Causale").Value) = False Then
            C_Description = Strings.Left(rrcd0.Fields("Causale").Value, 60)
        Else
            C_Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        End If
        'Apre la tabella Movimenti


        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        'Effettua la registrazione scrivendo sulla tabella  Partitadoppia

        rrcd4.AddNew()
        ' Header row of the transaction: document total on the contact's account, with TraIva 1
        ' and with Aliquota and QuotaDeduzione 0.
        rrcd4.Fields("dataTransazione").Value = Data.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = Data_report.Text
        ' Numero is already the unified reference here, so the header and the detail rows share
        ' it.
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

        rrcd4.Fields("numerotransazione").Value = NumTransA
        'tracciato
        rrcd4.Fields("TraIva").Value = 1
        ' Register section, VAT type and VAT number come from the first company row, as stamped
        ' into FE_Temp above.
        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
        'non ho quota detraibile        
        rrcd4.Fields("Aliquota").Value = 0
        rrcd4.Fields("QuotaDeduzione").Value = 0
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value

        Dim Idc As Double
        ' Account of C_Contatto. Group and project derive from it through Conto_Collegato and
        ' Progetto_Collegato, the same helpers used on the detail rows.
        Idc = IdContoRiLeggi(C_Contatto)

        rrcd4.Fields("idconto").Value = Idc
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(Idc)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(Idc)

        rrcd4.Fields("idPagamento").Value = C_Pagamento
        ' The second assignment is the one stored; it reads FE_Temp, which the earlier UPDATE set
        ' to C_Pagamento.
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        Dim dd As String
        ' The header description is always built from company, number and date, unlike
        ' C_Description, which prefers Causale and is used on the detail rows.
        dd = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)

        rrcd4.Fields("Description").Value = dd
        D = NomeFileImp.Text
        Dim R As Integer
        ' Repeated InStr searches, each starting just past the previous match, move R to the last
        ' backslash of the path.
        R = InStr(1, D, "\")
TTRRIva:
        If IsNt(R) = False Then
            Dim R1 As Integer
            R1 = InStr(R + 1, D, "\")
            If IsNt(R1) = False Then
                R = R1

                GoTo TTRRIva
            End If
        End If

        ' Example: for C:\Fatture\ft1.xml, R ends at 11 and Right keeps the 7 characters ft1.xml;
        ' Left then caps the name at 40 characters.
        D = Strings.Right(D, Len(D) - R)
        D = Strings.Left(D, 40)
        rrcd4.Fields("Ref_Nr").Value = D
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The document total goes on the avere side (prelievi) in both the euro and the currency
        ' pair. The depositi fields were zeroed first, so only one side holds an amount.
        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        End If
        ' Negative totals swap sides. For example, a total of -122.00 leaves eurodepositi 122.00
        ' and europrelievi 0. The eurodepositi check that follows then sees zero or a positive
        ' value, so at most one swap happens per pair.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0

        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0

        End If


        ' Same side swap for the currency pair, which is checked separately from the euro pair.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0

        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0

        End If


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0


        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        'RIMETTEVALUTAEURO
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        Dim SIGLAValuta As String
        Dim StringaValuta As String
        ' Both values are derived once, from the header's idprogettorendiconto and IdValuta, and
        ' are reused on every detail row.
        SIGLAValuta = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        StringaValuta = ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value)

        Dim IdxRen As Double
        Dim TassoR As Double
        IdxRen = rrcd4.Fields("idprogettorendiconto").Value
        ' TassoR depends on the header's currency, the document date and its report project. It is
        ' reused unchanged for all detail rows, even if their own IdValuta or idprogettorendiconto
        ' differ. Example: TassoR 0.8 with importodepositi 100 gives Darerendiconto 80 and
        ' TassoCambio 1.25.
        TassoR = F_TassoRendiconto(StringaValuta, CDate(DataDoc.Text), IdxRen)
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
        rrcd4.Fields("IsoValuta").Value = SIGLAValuta
        rrcd4.Fields("TassoCambio").Value = 1 / TassoR

        ' Writes the header row. rrcd4 stays open, so the detail rows are added to the same
        ' recordset.
        rrcd4.Update()
        ' Frees rrcd0 for the per-row query that drives the detail rows.
        rrcd0.Close()
        sql = " SELECT"
        sql = sql & vbNewLine & "  F.ID"
        sql = sql & vbNewLine & "  , F.EsigibilitaIVA"
        sql = sql & vbNewLine & "  , F.AliquotaIVAT"
        sql = sql & vbNewLine & "  , F.Numero"
        sql = sql & vbNewLine & "  , F.ImponibileImporto"
        sql = sql & vbNewLine & "  , F.Imposta"
        sql = sql & vbNewLine & "  , F.ImponibileImporto+F.Imposta As Totale"
        ' Quantita and Prezzo are not the row's own values. They are the sum of quantities and the
        ' average unit price over all staged rows whose AliquotaIVA equals this row's
        ' AliquotaIVAT. Example: two item rows at rate 22 with quantities 2 and 3 and prices 10
        ' and 20 give Quantita 5 and Prezzo 15 on each rate-22 row.
        sql = sql & vbNewLine & "  , (Select sum(Quantita) from FE_Temp" & NomePc & " AS F2"
        sql = sql & vbNewLine & "               Where AliquotaIVA = F.AliquotaIVAT) as Quantita "
        sql = sql & vbNewLine & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbNewLine & "  , (Select AVG(PrezzoUnitario) from FE_Temp" & NomePc & " AS F2"
        sql = sql & vbNewLine & "               Where AliquotaIVA = F.AliquotaIVAT) as Prezzo"
        sql = sql & vbNewLine & "  , F.IdProgetto"
        sql = sql & vbNewLine & "  , F.idprogettorendiconto"
        sql = sql & vbNewLine & "  , F.IdConto"
        sql = sql & vbNewLine & "  , F.IdValuta"
        sql = sql & vbNewLine & "  , F.IdGruppo"
        sql = sql & vbNewLine & "  , F.IdPagamento"
        sql = sql & vbNewLine & "  , F.IdSedeComp"
        sql = sql & vbNewLine & "  , F.IdSedeamm"
        sql = sql & vbNewLine & "  , F.SezIva"
        sql = sql & vbNewLine & "  , F.TipoIva"
        sql = sql & vbNewLine & "  , F.IdTraiva"
        sql = sql & vbNewLine & "  , F.IdContoIva"
        sql = sql & vbNewLine & "  , F.QuotaDeduzione"
        sql = sql & vbNewLine & "  , F.Deducibile "
        sql = sql & vbNewLine & "  , F.QuotaIvaDed "
        sql = sql & vbNewLine & "  , F.NumeroFatturaIVA "
        sql = sql & vbNewLine & "  FROM FE_Temp" & NomePc & " AS F"
        ' Only rows with a taxable amount become detail rows; the others are skipped here and only
        ' feed the two subqueries.
        sql = sql & vbNewLine & "  WHERE NOT F.ImponibileImporto IS NULL"
        sql = sql & vbNewLine & "  ORDER BY F.ID"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Each pass adds one taxable row and, when Imposta is not zero, one or two VAT rows. All
        ' of them share NumTransA, D, TassoR and SIGLAValuta.
        While rrcd0.EOF = False
            'Scrive in partita doppia 
            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = DataDoc.Text
            rrcd4.Fields("DataReport").Value = Data_report.Text

            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
            ' Detail rows use C_Description, built earlier from Causale or from company data.
            rrcd4.Fields("Description").Value = C_Description
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            rrcd4.Fields("numerotransazione").Value = NumTransA
            'IVA DIVISA PER ALIQUOTA 
            'SuSEZIVA

            'VIENE SCARICATO COSì IL TOTALE O PARZIALE 
            rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
            rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
            rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
            rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

            rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
            rrcd4.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value

            ' Detail rows carry no contact id; only the header row ties the transaction to the
            ' contact.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            'AGGIUNTO PER BADGES
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("idContatto").Value = 0
            End If


            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("Ref_Nr").Value = D
            rrcd4.Fields("NrPr").Value = ""
            rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
            rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
            ' The taxable amount goes on the dare side (depositi), opposite the document total
            ' that the header placed on avere.
            TaxTotal = rrcd0.Fields("ImponibileImporto").Value


            rrcd4.Fields("IdProgettoAdmin").Value = 0
            rrcd4.Fields("importodepositi").Value = TaxTotal
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = TaxTotal
            rrcd4.Fields("europrelievi").Value = 0
            'RIMETTEVALUTAEURO
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = TaxTotal
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0

            End If

            ' A negative taxable amount swaps sides. For example, -50.00 leaves eurodepositi 0 and
            ' europrelievi 50.00.
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0

            End If


            ' Same side swap for the currency pair.
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                rrcd4.Fields("importoprelievi").Value = 0

            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                rrcd4.Fields("importodepositi").Value = 0

            End If


            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = 0

            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Report amounts use TassoR from the header's currency, not a rate for this row's
            ' IdValuta.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
            rrcd4.Fields("IsoValuta").Value = SIGLAValuta
            rrcd4.Fields("TassoCambio").Value = 1 / TassoR
            rrcd4.Update()
            ' A row with zero tax adds no VAT row; only its taxable row is written.
            If rrcd0.Fields("Imposta").Value <> 0 Then
                Dim Deducibile As Boolean
                ' The Deducibile flag comes from FE_Temp, and a null QuotaDeduzione counts as 0.
                Deducibile = rrcd0.Fields("Deducibile").Value
                Dim QuotaDeduzione As Double
                QuotaDeduzione = 0
                If IsNt(rrcd0.Fields("QuotaDeduzione").Value) = False Then
                    QuotaDeduzione = rrcd0.Fields("QuotaDeduzione").Value
                End If
                If IsNt(QuotaDeduzione) = True Then Deducibile = False
                ' A share strictly between 0 and 100 forces the deductible path whatever the flag
                ' says; otherwise the flag decides. Examples: flag False with share 40 takes the
                ' split path, flag False with share 100 takes the non-deductible path, and flag
                ' True with share 0 also takes the split path.
                If QuotaDeduzione > 0 And QuotaDeduzione < 100 Then Deducibile = True

                'deducibile 
                If Deducibile = True Then
                    ' A share above 99, such as 99.5 or 100, posts the whole Imposta as one row.
                    ' Lower shares split the tax into a deductible row and a non-deductible row.
                    If QuotaDeduzione > 99 Then

                        'Scrive in partita doppia 
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        ' ADO field names are not case-sensitive, so this replaces the Description
                        ' just set. VAT rows end up described as "IVA al" plus the rate, for
                        ' example "IVA al 22%".
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                        rrcd4.Fields("numerotransazione").Value = NumTransA
                        'IVA DIVISA PER ALIQUOTA 
                        'su Iva Acquisti Deducibili

                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value


                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDeduzione

                        ' TraIva is written twice; the value stored is Tipo_Iva.
                        rrcd4.Fields("TraIva").Value = Tipo_Iva

                        rrcd4.Fields("idContatto").Value = 0
                        ' The VAT goes to the account returned by F_IvaAcuisti, not to the row's
                        ' own account.
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        'AGGIUNTO PER BADGES##
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                        rrcd4.Fields("Ref_Nr").Value = D
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' The full tax is placed on the dare side, with the same sign swaps as the
                        ' taxable row.
                        TaxTotal = rrcd0.Fields("Imposta").Value


                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = TaxTotal
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = TaxTotal
                        rrcd4.Fields("europrelievi").Value = 0
                        'RIMETTEVALUTAEURO
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = TaxTotal
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If

                        If rrcd4.Fields("europrelievi").Value < 0 Then
                            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                            rrcd4.Fields("europrelievi").Value = 0

                        End If

                        If rrcd4.Fields("eurodepositi").Value < 0 Then
                            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                            rrcd4.Fields("eurodepositi").Value = 0

                        End If


                        If rrcd4.Fields("importoprelievi").Value < 0 Then
                            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                            rrcd4.Fields("importoprelievi").Value = 0

                        End If

                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                            rrcd4.Fields("importodepositi").Value = 0

                        End If


                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0

                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
                        rrcd4.Fields("IsoValuta").Value = SIGLAValuta
                        rrcd4.Fields("TassoCambio").Value = 1 / TassoR
                        rrcd4.Update()


                    Else
                        'Scrive in partita doppia 
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                        rrcd4.Fields("numerotransazione").Value = NumTransA
                        'IVA DIVISA PER ALIQUOTA 
                        'su Iva Acquisti Deducibili
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value


                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDeduzione

                        ' Deductible part of a split: TraIva from Tipo_IvaPD(), the F_IvaAcuisti
                        ' account, and Quantita and Prezzo set to 0.
                        rrcd4.Fields("TraIva").Value = Tipo_IvaPD()

                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        'AGGIUNTO PER BADGES
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If


                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                        rrcd4.Fields("Ref_Nr").Value = D
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = 0
                        rrcd4.Fields("Prezzo").Value = 0
                        ' The amount is QuotaIvaDed as staged, not computed from the share here.
                        ' Example: Imposta 22.00 with share 40 and QuotaIvaDed 8.80 gives this row
                        ' 8.80.
                        TaxTotal = rrcd0.Fields("QuotaIvaDed").Value


                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = TaxTotal
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = TaxTotal
                        rrcd4.Fields("europrelievi").Value = 0
                        'RIMETTEVALUTAEURO
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = TaxTotal
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If


                        If rrcd4.Fields("europrelievi").Value < 0 Then
                            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                            rrcd4.Fields("europrelievi").Value = 0

                        End If

                        If rrcd4.Fields("eurodepositi").Value < 0 Then
                            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                            rrcd4.Fields("eurodepositi").Value = 0

                        End If


                        If rrcd4.Fields("importoprelievi").Value < 0 Then
                            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                            rrcd4.Fields("importoprelievi").Value = 0

                        End If

                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                            rrcd4.Fields("importodepositi").Value = 0

                        End If


                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0

                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
                        rrcd4.Fields("IsoValuta").Value = SIGLAValuta
                        rrcd4.Fields("TassoCambio").Value = 1 / TassoR
                        rrcd4.Update()
                        ' ************ NON DEDUCIBILE
                        'Scrive in partita doppia 
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                        rrcd4.Fields("numerotransazione").Value = NumTransA
                        'IVA NON DEDUCIBILE  
                        'SuSEZIVA

                        'VIENE SCARICATO COSì IL TOTALE O PARZIALE 
                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        ' The non-deductible row records the complementary share, for example 60
                        ' when the deductible share is 40.
                        rrcd4.Fields("QuotaDeduzione").Value = 100 - QuotaDeduzione

                        ' The final TraIva is Tipo_IvaND, and the row stays on the staged row's
                        ' own account.
                        rrcd4.Fields("TraIva").Value = Tipo_IvaND

                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        'AGGIUNTO PER BADGES
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If


                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                        rrcd4.Fields("Ref_Nr").Value = D
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' The remainder, for example 22.00 - 8.80 = 13.20, so the two split rows
                        ' add up to Imposta.
                        TaxTotal = rrcd0.Fields("Imposta").Value - rrcd0.Fields("QuotaIvaDed").Value


                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = TaxTotal
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = TaxTotal
                        rrcd4.Fields("europrelievi").Value = 0
                        'RIMETTEVALUTAEURO
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = TaxTotal
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If


                        If rrcd4.Fields("europrelievi").Value < 0 Then
                            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                            rrcd4.Fields("europrelievi").Value = 0

                        End If

                        If rrcd4.Fields("eurodepositi").Value < 0 Then
                            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                            rrcd4.Fields("eurodepositi").Value = 0

                        End If


                        If rrcd4.Fields("importoprelievi").Value < 0 Then
                            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                            rrcd4.Fields("importoprelievi").Value = 0

                        End If

                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                            rrcd4.Fields("importodepositi").Value = 0

                        End If


                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0

                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
                        rrcd4.Fields("IsoValuta").Value = SIGLAValuta
                        rrcd4.Fields("TassoCambio").Value = 1 / TassoR
                        rrcd4.Update()

                    End If
                Else 'NO Deducibile 
                    'Scrive in partita doppia 
                    rrcd4.AddNew()
                    rrcd4.Fields("dataTransazione").Value = Data.Text
                    rrcd4.Fields("dataFattura").Value = DataDoc.Text
                    rrcd4.Fields("DataReport").Value = Data_report.Text
                    rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                    rrcd4.Fields("Description").Value = C_Description
                    rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                    rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                    rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                    rrcd4.Fields("numerotransazione").Value = NumTransA
                    'IVA NON DEDUCIBILE  
                    'SuSEZIVA

                    'VIENE SCARICATO COSì IL TOTALE O PARZIALE 
                    rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                    rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                    rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                    rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value


                    rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                    ' Non-deductible path: the whole Imposta is posted on the row's own account
                    ' with Tipo_IvaND, and QuotaDeduzione is recorded as read.
                    rrcd4.Fields("QuotaDeduzione").Value = QuotaDeduzione

                    rrcd4.Fields("TraIva").Value = Tipo_IvaND

                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                    rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    'AGGIUNTO PER BADGES
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                        rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                        rrcd4.Fields("idContatto").Value = 0
                    End If

                    rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                    rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                    rrcd4.Fields("Ref_Nr").Value = D
                    rrcd4.Fields("NrPr").Value = ""
                    rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                    rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                    TaxTotal = rrcd0.Fields("Imposta").Value

                    rrcd4.Fields("IdProgettoAdmin").Value = 0
                    rrcd4.Fields("importodepositi").Value = TaxTotal
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = TaxTotal
                    rrcd4.Fields("europrelievi").Value = 0
                    'RIMETTEVALUTAEURO
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = TaxTotal
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If

                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                        rrcd4.Fields("europrelievi").Value = 0

                    End If

                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                        rrcd4.Fields("eurodepositi").Value = 0

                    End If


                    If rrcd4.Fields("importoprelievi").Value < 0 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                        rrcd4.Fields("importoprelievi").Value = 0

                    End If

                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                        rrcd4.Fields("importodepositi").Value = 0

                    End If


                    rrcd4.Fields("Spunta").Value = 0
                    rrcd4.Fields("definito").Value = 0

                    rrcd4.Fields("Correzione").Value = 0
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * TassoR
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * TassoR
                    rrcd4.Fields("IsoValuta").Value = SIGLAValuta
                    rrcd4.Fields("TassoCambio").Value = 1 / TassoR
                    rrcd4.Update()
                End If
            End If

            ' Moves to the next staged row; the loop ends at EOF, after the last row with a
            ' taxable amount.
            rrcd0.MoveNext()
        End While
        ' Every row was already written by its own Update, so closing here discards nothing.
        rrcd4.Close()

        rrcd0.Close()
        Call Close_rrcd()

        'Eliminazione transazione annullate
        sql = "Delete from Partitadoppia where (ImportoDepositi = 0) AND (ImportoPrelievi = 0) AND (EuroDepositi = 0) AND (EuroPrelievi = 0)"
        ' Removes every Partitadoppia row whose four amount fields are all zero, such as a split
        ' row with QuotaIvaDed 0. The filter does not use NumTransA, so matching rows of other
        ' transactions are removed too.
        cn.Execute(sql)


        ' These calls run in this order only after all rows are written and the zero rows are
        ' removed; the last three receive NumTransA and Id_SedeGlobale.
        Call SalvaAnagrafica()
        Call MemorizzaData()

        Call P_AggiornaLoco(NumTransA, Id_SedeGlobale)


        Call AggiornaScadenziari(NumTransA, Id_SedeGlobale, False)
        Call CheckDifferenceReportNTransazione(NumTransA, Id_SedeGlobale)
        ' The cursor is reset only on this path; the error path leaves it unchanged.
        Me.Cursor = Cursors.Default
        Call Close_rrcd()
        On Error GoTo errorHandler
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        ' Removes any row, of any transaction, that lacks a transaction date, a report date or a
        ' transaction number.
        cn.Execute(sql)
        ' Keeps normal completion from falling into the handler.
        Exit Sub

errorHandler:
        ' Shows the error text and saves the current contents of sql. If the failure happened
        ' while setting fields, this is the last statement built, not the failing step.
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)

        ' The procedure stops at the first failed step, so no further lines or updates are
        ' written. A line still being added is dropped and the recordsets are closed.
        Resume Chiudi
Chiudi:
        ' Resume Next lets each cleanup step run even if CancelUpdate fails, for example when
        ' rrcd4 is closed or has no pending row.
        On Error Resume Next
        rrcd4.CancelUpdate()
        Call Close_rrcd()


    End Sub


End Class
