' Posts a purchase invoice held in the temp table FE_Temp plus NomePc into the partitadoppia
' ledger as one journal entry. LggRegistraA first takes a VAT document number and a journal
' number. It stamps both, the site and an optional payment id onto the temp rows, then writes one
' supplier row for the document total. It then walks the temp rows that carry a taxable amount and
' writes a cost row for each; when there is tax, it adds one or two VAT rows chosen by the
' deductibility fields. All rows share the journal number, file-name reference and one
' report-currency rate taken before the loop; afterwards zero-amount and incomplete ledger rows
' are deleted table-wide and follow-up routines run with the journal number and site.
Imports System.Data.OleDb
Imports ADODB
Imports Scripting

Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in a fixed order: numbering, stamping the temp table, supplier row, per-row cost and
    ''' VAT rows, clean-up, follow-up calls. rrcd0 reads the temp table, and rrcd4 stays open from
    ''' the supplier row to the end of the loop, so every AddNew/Update pair goes through that one
    ''' recordset. rrcd0, rrcd4, cn, sql and the C_ values are not declared in this method.
    ''' </summary>
    Private Sub LggRegistraA()


        Dim LaRigaDocumento As Double
        Dim NumeroRegistrazione As Long

        Dim Descrizione As String
        Dim NomeFile As String
        Dim SlashPos As Integer
        Dim MySlashPos As Integer

        Dim Id_Conto_Fornitore As Double
        Dim IdCrRendiconto As Double
        Dim ValutaIso As String
        Dim Valu As String
        Dim Id_Progetto As Double
        Dim Dare As Double
        Dim SiUsaBadge As Boolean
        Dim Importo As Decimal

        On Error GoTo Errore
        ' Id_SedeGlobale is written into the temp rows and every ledger row and passed to the
        ' follow-up calls, so it is filled in first when IsNt flags it.
        If IsNt(Id_SedeGlobale) Then
            Call IdSedeGlobal()
        End If

        ' LaRigaDocumento becomes the VAT document number written into every temp row. Without one
        ' (no such VAT section, or a type it does not number) the posting ends here, before any
        ' ledger row is written.
        Call AggiornaProgressivoIva(Sezionale_Iva, Tipoiva, LaRigaDocumento)
        If IsNt(LaRigaDocumento) Then
            MsgBox("Numero IVA non assegnato: controllare sezionale e tipo IVA")
            Exit Sub
        End If

        ' From here until the handler is restored, a failing statement is skipped silently and the
        ' next one runs, except that a failure setting the VAT number ends the posting.
        On Error Resume Next
        ' Every temp row gets the same VAT number, and each ledger row later copies it into
        ' NumeroFattura through the NumeroFatturaIVA column.
        cn.Execute("Update  FE_Temp" & NomePc & "  set numerofatturaIVA = " & LaRigaDocumento)
        If Err.Number <> 0 Then
            Call MsgBox(Err.Description)
            Exit Sub
        End If

        ' The journal number is taken and shown after the VAT number. Every row written later
        ' carries it in numerotransazione; AggiornaProgressivoPrimaNota retries until it has one.
        Call AggiornaProgressivoPrimaNota(NumeroRegistrazione)
        ' The message box is modal, so the user must close it before any row is written to
        ' partitadoppia.
        Call MsgBox("Num. Reg. " & NumeroRegistrazione)





        ' Stamps the journal number and site on all temp rows whatever their content; the ledger
        ' rows below take both values from the locals, not from these columns.
        sql = " UPDATE FE_Temp" & NomePc & " SET NumeroTransazione =" & NumeroRegistrazione & ", IdSede = " & Id_SedeGlobale

        cn.Execute(sql)
        ' The payment id is copied only when C_Pagamento passes the IsNt test; otherwise each temp
        ' row keeps its own idPagamento, which is what the ledger rows read.
        If Not IsNt(C_Pagamento) Then
            sql = " UPDATE FE_Temp" & NomePc & " SET idPagamento =" & C_Pagamento

            cn.Execute(sql)
        End If

        ' Keeps the journal number in N_transizioneRipartita, which is not a local, so it outlives
        ' this call.
        N_transizioneRipartita = NumeroRegistrazione
        Call Close_rrcd()

        ' From here a failure jumps to Errore, which reports it and resumes at the next statement,
        ' so later rows can still be written after one fails.
        On Error GoTo Errore
        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        ' This first query only tests whether any temp row names a company. With none, nothing is
        ' posted, but the VAT and journal numbers taken above stay stamped on the temp rows.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If

        rrcd0.Close()

        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        ' The same query is reopened. Its first row, the lowest ID with a company name, supplies
        ' the description, invoice number, ids and VAT fields for the supplier row.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not IsNt(rrcd0.Fields("Causale").Value) Then
            ' A Causale wins over the built text. Either way the text is cut to 60 characters and
            ' becomes C_Description for every cost row.
            C_Description = Strings.Left(rrcd0.Fields("Causale").Value, 60)
        Else

            ' With company Alfa and number 15, the text starts "Alfa Fatt.15 " followed by the
            ' DataDoc text, then is cut at 60 characters.
            C_Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        End If


        ' rrcd4 is used only for AddNew and Update; none of the rows the filter returns are read.
        ' It stays open through the whole loop below and is closed only after it.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = Data.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = Data_report.Text
        ' The supplier row takes its invoice number, project, sites, VAT section, type and number
        ' from the first named temp row. TraIva is fixed at 1 and Aliquota and QuotaDeduzione at
        ' 0, unlike the cost and VAT rows.
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
        rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
        rrcd4.Fields("TraIva").Value = 1
        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
        rrcd4.Fields("Aliquota").Value = 0

        rrcd4.Fields("QuotaDeduzione").Value = 0
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value

        ' The supplier account comes from C_Contatto, not from the temp row's idcontatto written
        ' just above. The group and project then follow from that account.
        Id_Conto_Fornitore = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("idconto").Value = Id_Conto_Fornitore
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(Id_Conto_Fornitore)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(Id_Conto_Fornitore)
        'non spiegabile hafnature
        rrcd4.Fields("idPagamento").Value = C_Pagamento
        ' The temp row's idPagamento is the value kept. When the update above copied C_Pagamento
        ' into the temp rows, both values agree.
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


        ' Unlike C_Description, this text ignores Causale, so the supplier row always shows
        ' company, invoice number and document date, cut at 60 characters.
        Descrizione = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        rrcd4.Fields("Description").Value = Descrizione


        NomeFile = NomeFileImp.Text
        ' Looks for the last backslash so that only the file name, without folders, is stored as
        ' Ref_Nr.
        SlashPos = InStr(1, NomeFile, "\")
        ' Each pass searches for a further backslash after SlashPos and moves to it, leaving when
        ' none is found. For C:\dati\fatt.xml, SlashPos goes to 3, then 8, and the search past 8
        ' finds nothing.
        Do
            If Not IsNt(SlashPos) Then
                MySlashPos = InStr(SlashPos + 1, NomeFile, "\")
                If Not IsNt(MySlashPos) Then
                    SlashPos = MySlashPos


                Else

                    Exit Do


                End If
            Else

                Exit Do


            End If
        Loop
        ' Length 16 minus 8 keeps the last 8 characters, fatt.xml. The result is then cut to 40
        ' characters and reused as Ref_Nr on every row of this entry.
        NomeFile = Strings.Right(NomeFile, Len(NomeFile) - SlashPos)
        NomeFile = Strings.Left(NomeFile, 40)

        rrcd4.Fields("Ref_Nr").Value = NomeFile
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' The supplier row carries the document total on the credit side (prelievi), while the
        ' cost and VAT rows below carry their amounts on the debit side (depositi). With taxable
        ' 100, tax 22 and total 122, the supplier row holds 122 against rows of 100 and 22.
        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        ' The currency amount takes the same total in every currency, as the cost and VAT rows
        ' below take theirs.
        rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value

        ' For IdValuta 1001 the currency amounts are set to 0 and the total, the same values they
        ' already hold at this point.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value

        End If

        ' These four checks move a negative amount to the opposite column as a positive one. A
        ' total of -122 gives europrelievi -122, which becomes eurodepositi 122 with europrelievi
        ' 0; the next check then sees 122 and leaves it. The two currency columns are handled the
        ' same way.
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


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For IdValuta 1001 the currency columns are copied from the euro columns after the sign
        ' swap, so both pairs match for that currency.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        ' The report rate is worked out once, from this first row's report project and currency
        ' and the document date. Dare and ValutaIso stay in use for every cost and VAT row in the
        ' loop, even if a later temp row names another project or currency.
        IdCrRendiconto = F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value)
        ValutaIso = F_ValutaIso(IdCrRendiconto)
        Valu = StringaValuta(rrcd4.Fields("IdValuta").Value)
        Id_Progetto = rrcd4.Fields("idprogettorendiconto").Value
        Dare = F_TassoRendiconto(Valu, CDate(DataDoc.Text), Id_Progetto)
        ' Report amounts are the currency amounts times Dare, and TassoCambio holds the inverse.
        ' With Dare 0.5, a credit of 122 gives AvereRendiconto 61 and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Dare
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Dare
        rrcd4.Fields("IsoValuta").Value = ValutaIso
        rrcd4.Fields("TassoCambio").Value = (1 / Dare)

        ' The supplier row is stored before rrcd0 is closed and reopened on the per-line query;
        ' rrcd4 stays open.
        rrcd4.Update()
        rrcd0.Close()
        ' Returns only rows with a taxable amount, in ID order, and each of them yields one cost
        ' row. Quantita and Prezzo come from subqueries over all temp rows whose AliquotaIVA
        ' equals this row's AliquotaIVAT, so rows sharing a rate get the same quantity sum and
        ' average unit price.
        sql = " SELECT"
        sql = sql & vbCrLf & "  F.ID"
        sql = sql & vbCrLf & "  , F.EsigibilitaIVA"
        sql = sql & vbCrLf & "  , F.AliquotaIVAT"
        sql = sql & vbCrLf & "  , F.Numero"
        sql = sql & vbCrLf & "  , F.ImponibileImporto"
        sql = sql & vbCrLf & "  , F.Imposta"
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbCrLf & "  , (Select sum(Quantita) from FE_Temp" & NomePc & " AS F2"
        sql = sql & vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Quantita "
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbCrLf & "  , (Select AVG(PrezzoUnitario) from FE_Temp" & NomePc & " AS F2"
        sql = sql & vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Prezzo"
        sql = sql & vbCrLf & "  , F.IdProgetto"
        sql = sql & vbCrLf & "  , F.idprogettorendiconto"

        sql = sql & vbCrLf & "  , F.IdConto"
        sql = sql & vbCrLf & "  , F.IdValuta"
        sql = sql & vbCrLf & "  , F.IdGruppo"
        sql = sql & vbCrLf & "  , F.IdPagamento"
        sql = sql & vbCrLf & "  , F.IdSedeComp"
        sql = sql & vbCrLf & "  , F.IdSedeamm"
        sql = sql & vbCrLf & "  , F.SezIva"
        sql = sql & vbCrLf & "  , F.TipoIva"
        sql = sql & vbCrLf & "  , F.IdTraiva"
        sql = sql & vbCrLf & "  , F.IdContoIva"
        sql = sql & vbCrLf & "  , F.QuotaDeduzione"
        sql = sql & vbCrLf & "  , F.Deducibile "
        sql = sql & vbCrLf & "  , F.QuotaIvaDed "
        sql = sql & vbCrLf & "  , F.NumeroFatturaIVA "
        sql = sql & vbCrLf & "  FROM FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & "  WHERE NOT F.ImponibileImporto IS NULL"
        sql = sql & vbCrLf & "  ORDER BY F.ID"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' For each temp row this writes a cost row and then, when Imposta is not zero, either one
        ' VAT row (fully deductible or non-deductible) or two (partly deductible).
        Do While Not rrcd0.EOF
            'Scrittura partita doppia iva
            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = DataDoc.Text
            rrcd4.Fields("DataReport").Value = Data_report.Text
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
            rrcd4.Fields("Description").Value = C_Description
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
            ' Cost rows take TraIva, Aliquota and QuotaDeduzione from the temp row and the account
            ' from its idconto. Group and project follow from that account.
            rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
            rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
            rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
            rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
            rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
            rrcd4.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
            ' idContatto is 0 on cost and VAT rows; only the supplier row keeps the contact.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


            ' When F_UsaBadge is true for the account, the row gets the badge of C_Contatto, which
            ' is the same contact for every row of the entry.
            SiUsaBadge = F_UsaBadge(rrcd4.Fields("idconto").Value)
            If SiUsaBadge Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("idContatto").Value = 0
            End If

            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


            rrcd4.Fields("Ref_Nr").Value = NomeFile
            rrcd4.Fields("NrPr").Value = ""
            ' These are the per-rate totals from the subqueries, not this temp row's own quantity
            ' and price.
            rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
            rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
            ' The taxable amount goes to the debit columns in both currencies. A negative amount
            ' is moved to the credit columns by the checks below, so -100 becomes europrelievi and
            ' importoprelievi of 100.
            Importo = rrcd0.Fields("ImponibileImporto").Value
            rrcd4.Fields("IdProgettoAdmin").Value = 0
            rrcd4.Fields("importodepositi").Value = Importo
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = Importo
            rrcd4.Fields("europrelievi").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = Importo
                rrcd4.Fields("importoprelievi").Value = 0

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


            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            ' Uses the Dare taken before the loop; with Dare 0.5, a debit of 100 gives
            ' Darerendiconto 50.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Dare
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Dare
            rrcd4.Fields("IsoValuta").Value = ValutaIso
            rrcd4.Fields("TassoCambio").Value = (1 / Dare)

            rrcd4.Update()
            ' A zero-tax line gets only its cost row, and QuotaDed and SiImportoDeducibile are not
            ' worked out for it.
            If rrcd0.Fields("Imposta").Value <> 0 Then
                Dim QuotaDed As Double
                ' Deducibile is only the starting value, because a quota strictly between 0 and
                ' 100 forces the split. Deducibile true with quota 100 gives one VAT-account row.
                ' True with 0 goes to the split. False with 100 or 0 gives one non-deductible row.
                ' False with 40 gives the split.
                Dim SiImportoDeducibile As Boolean = rrcd0.Fields("Deducibile").Value
                QuotaDed = 0
                ' A null QuotaDeduzione leaves QuotaDed at 0.
                If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                    QuotaDed = rrcd0.Fields("QuotaDeduzione").Value
                End If

                If IsNt(QuotaDed) Then SiImportoDeducibile = False

                If QuotaDed > 0 And QuotaDed < 100 Then SiImportoDeducibile = True

                If SiImportoDeducibile Then
                    '100% IVA
                    If QuotaDed > 99 Then

                        ' The whole tax goes to the purchase VAT account from F_IvaAcuisti, with
                        ' TraIva taken from Tipo_Iva().
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value

                        rrcd4.Fields("Description").Value = C_Description
                        ' ADO looks fields up by name regardless of case, so this label, for
                        ' example IVA al 22%, replaces C_Description on every VAT row.
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDed
                        ' The second TraIva assignment wins, so the temp row's IdTraiva is
                        ' replaced by Tipo_Iva().
                        rrcd4.Fields("TraIva").Value = Tipo_Iva()
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


                        SiUsaBadge = F_UsaBadge(rrcd4.Fields("idconto").Value)
                        If SiUsaBadge Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                        rrcd4.Fields("Ref_Nr").Value = NomeFile
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' The full Imposta, for example 22, goes on the debit side.
                        Importo = rrcd0.Fields("Imposta").Value
                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = Importo
                        rrcd4.Fields("europrelievi").Value = 0

                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = Importo
                            rrcd4.Fields("importoprelievi").Value = 0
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

                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Dare
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Dare
                        rrcd4.Fields("IsoValuta").Value = ValutaIso
                        rrcd4.Fields("TassoCambio").Value = (1 / Dare)


                        rrcd4.Update()



                    Else
                        'parzialmente deducibile
                        rrcd4.AddNew()

                        ' This is the first row of the split. The deductible share QuotaIvaDed
                        ' goes to the purchase VAT account with TraIva from Tipo_IvaPD() and the
                        ' quota itself in QuotaDeduzione.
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
                        rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione

                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDed

                        rrcd4.Fields("TraIva").Value = Tipo_IvaPD()
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


                        SiUsaBadge = F_UsaBadge(rrcd4.Fields("idconto").Value)
                        If SiUsaBadge Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                        rrcd4.Fields("Ref_Nr").Value = NomeFile
                        rrcd4.Fields("NrPr").Value = ""
                        ' Quantity and price are 0 here, so they appear only on the second row of
                        ' the split.
                        rrcd4.Fields("Quantita").Value = 0
                        rrcd4.Fields("Prezzo").Value = 0
                        ' QuotaIvaDed is read from the temp row, not derived from QuotaDed here.
                        ' With Imposta 22, quota 40 and QuotaIvaDed 8.80, this row holds 8.80.
                        Importo = rrcd0.Fields("QuotaIvaDed").Value
                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = Importo
                        rrcd4.Fields("europrelievi").Value = 0

                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = Importo
                            rrcd4.Fields("importoprelievi").Value = 0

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

                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Dare
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Dare
                        rrcd4.Fields("IsoValuta").Value = ValutaIso
                        rrcd4.Fields("TassoCambio").Value = (1 / Dare)


                        rrcd4.Update()
                        ' This is the second row of the split. The rest of the tax goes to the
                        ' temp row's own cost account as non-deductible, with TraIva from
                        ' Tipo_IvaND().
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
                        rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione

                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value

                        ' A quota of 40 gives 60 here; a quota of 0 reached through Deducibile
                        ' true gives 100.
                        rrcd4.Fields("QuotaDeduzione").Value = 100 - QuotaDed

                        rrcd4.Fields("TraIva").Value = Tipo_IvaND()

                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                        SiUsaBadge = F_UsaBadge(rrcd4.Fields("idconto").Value)
                        If SiUsaBadge Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                        rrcd4.Fields("Ref_Nr").Value = NomeFile
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' 22 minus 8.80 leaves 13.20, so the two split rows add up to Imposta. If
                        ' QuotaIvaDed exceeds Imposta, the negative rest is moved to the credit
                        ' columns by the checks below.
                        Importo = rrcd0.Fields("Imposta").Value - rrcd0.Fields("QuotaIvaDed").Value
                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = Importo
                        rrcd4.Fields("europrelievi").Value = 0

                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = Importo
                            rrcd4.Fields("importoprelievi").Value = 0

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

                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Dare
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Dare
                        rrcd4.Fields("IsoValuta").Value = ValutaIso
                        rrcd4.Fields("TassoCambio").Value = (1 / Dare)


                        rrcd4.Update()


                    End If

                Else
                    'IVA non deducibile 100%
                    rrcd4.AddNew()
                    ' In the non-deductible case the whole Imposta is added to the temp row's cost
                    ' account with TraIva from Tipo_IvaND(). QuotaDeduzione keeps QuotaDed, which
                    ' here is 0 or less, or at least 100.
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
                    rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione
                    rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                    rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value

                    rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                    rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                    rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                    rrcd4.Fields("QuotaDeduzione").Value = QuotaDed
                    rrcd4.Fields("TraIva").Value = Tipo_IvaND()

                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                    SiUsaBadge = F_UsaBadge(rrcd4.Fields("idconto").Value)
                    If SiUsaBadge Then
                        rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                        rrcd4.Fields("idContatto").Value = 0
                    End If

                    rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                    rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                    rrcd4.Fields("Ref_Nr").Value = NomeFile
                    rrcd4.Fields("NrPr").Value = ""
                    rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                    rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                    Importo = rrcd0.Fields("Imposta").Value
                    rrcd4.Fields("IdProgettoAdmin").Value = 0
                    rrcd4.Fields("importodepositi").Value = Importo
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = Importo
                    rrcd4.Fields("europrelievi").Value = 0

                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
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

                    rrcd4.Fields("Spunta").Value = 0
                    rrcd4.Fields("definito").Value = 0
                    rrcd4.Fields("Correzione").Value = 0
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Dare
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Dare
                    rrcd4.Fields("IsoValuta").Value = ValutaIso
                    rrcd4.Fields("TassoCambio").Value = (1 / Dare)

                    rrcd4.Update()


                End If

            End If

            ' MoveNext comes after all rows written for this temp row, so each temp row is visited
            ' once.
            rrcd0.MoveNext()
        Loop

        ' rrcd4 is closed only here, after the last VAT row, because the loop's AddNew calls all
        ' go through it.
        rrcd4.Close()

        rrcd0.Close()

        Call Close_rrcd()

        ' The delete has no filter on the transaction, so rows with all four amounts zero are
        ' removed from the whole table, including this entry's zero taxable lines.
        sql = "Delete from Partitadoppia where (ImportoDepositi = 0) AND (ImportoPrelievi = 0) AND (EuroDepositi = 0) AND (EuroPrelievi = 0)"

        cn.Execute(sql)
        ' The follow-up calls run after the zero rows are gone, and they are given the journal
        ' number and site, not the temp table.
        Call SalvaAnagrafica()
        Call MemorizzaData()

        Call P_AggiornaLoco(NumeroRegistrazione, Id_SedeGlobale)
        Call AggiornaScadenziari(NumeroRegistrazione, Id_SedeGlobale, False)

        Call CheckDifferenceReportNTransazione(NumeroRegistrazione, Id_SedeGlobale)
        Me.Cursor = Cursors.Default

        Call Close_rrcd()
        On Error GoTo Errore

        ' This delete is also table-wide: any ledger row without a transaction date, report date
        ' or journal number is removed, whatever entry it belongs to.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"

        cn.Execute(sql)


        ' Keeps the normal path from running into the handler.
        Exit Sub


' Reached from any failing statement after On Error GoTo Errore. It shows the message and passes
' sql, the last SQL text built, which may not be what failed, for example when a field assignment
' on rrcd4 raised the error.
Errore:

        Call MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)

        ' Returns to the statement after the one that failed, so the posting carries on. A failed
        ' field assignment leaves that field unset on the row that is then updated.
        Resume Next


    End Sub

End Class
