' Posts a purchase invoice staged in the per-PC table FE_Temp (its name ends with
' ApriDbSede.NomePc) into the partitadoppia ledger as one numbered registration. It first gets a
' VAT number and a registration number and stamps them, with the site and payment, on every staged
' row. It then writes a supplier row from the first staged row that has a company name. For each
' staged row with a taxable amount it writes a cost row, plus one or two VAT rows chosen by that
' row's deduction share when the row has tax. The recordsets rrcd0 (reading FE_Temp) and rrcd4
' (appending to partitadoppia) are declared outside this method and reused step by step, so each
' is closed before it is opened again. Afterwards it deletes ledger rows that have zero amounts or
' lack key fields, and calls the follow-up routines with the registration number and site; every
' error goes to one handler that reports it and resumes.
Imports ADODB

Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    Private Sub LggRegistraV()
        ' ContoGiroE holds the supplier account read from C_Contatto and only sets the supplier
        ' row's account, group and project; x ends up as the Ref_Nr text that every row of this
        ' posting reuses.
        Dim ContoGiroE As Double
        Dim NomeFile As String
        Dim NValt As Integer
        Dim Description As String
        Dim x As String

        'Crea Partita Doppia effettivo con testate di fattura
        On Error GoTo lggerr

        'Provvisorio per test
        If IsNothing.IsNt(C_Pagamento) = False Then
            ' Only the staged row with ID 1 gets the payment here; a later UPDATE writes
            ' C_Pagamento to every staged row, and the ledger rows copy idPagamento from there.
            sql = "UPDATE FE_Temp" & ApriDbSede.NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
            cn.Execute(sql)
        End If

        'Memorizza numero 
        If IsNothing.IsNt(Identificasede.Id_SedeGlobale) = True Then
            ' The site id must be known before anything is written, since it is stamped on FE_Temp
            ' and stored as idsede on every ledger row.
            Identificasede.IdSedeGlobal()
        End If

        Dim numeroFatturaIva As Double

        ' Sezionale_Iva and Tipoiva select the VAT sequence; numeroFatturaIva starts without a
        ' value and the value the call leaves in it is tested right after, deciding whether the
        ' posting continues.
        AggiornaProgressivoIva(Sezionale_Iva, Tipoiva, numeroFatturaIva)

        ' Without a VAT number (no such VAT section, or a type it does not number) the posting ends
        ' here, before any ledger row is written.
        If IsNothing.IsNt(numeroFatturaIva) Then
            MsgBox("Numero IVA non assegnato: controllare sezionale e tipo IVA")
            Exit Sub
        End If

        ' Until error handling is switched back below, a failing statement is skipped and the next
        ' one runs; for example, an empty C_Pagamento leaves the payment UPDATE text ending after
        ' the equals sign, and that statement is simply passed over.
        On Error Resume Next
        ' The UPDATE has no WHERE clause, so every staged row gets the same VAT number, which each
        ' ledger row later copies from NumeroFatturaIVA.
        EseguiSqlComm("Update  FE_Temp" & ApriDbSede.NomePc & "  set numerofatturaIVA = " & numeroFatturaIva)

        Dim NT_RIPARTITA As Long
        ' The value left in NT_RIPARTITA is the registration number shared by all rows of this
        ' posting; it is shown to the user, stored in the global used for corrections and passed
        ' to the follow-up routines.
        AggiornaProgressivoPrimaNota(NT_RIPARTITA)
        MsgBox("Num. Reg. " & NT_RIPARTITA)

        ' Again no WHERE clause: registration number and site go onto every staged row.
        sql = " UPDATE FE_Temp" & ApriDbSede.NomePc & " SET NumeroTransazione =" & NT_RIPARTITA & ", IdSede = " & Identificasede.Id_SedeGlobale
        cn.Execute(sql)

        ' All staged rows now carry C_Pagamento, replacing whatever the import put there.
        sql = " UPDATE FE_Temp" & ApriDbSede.NomePc & " SET idPagamento =" & C_Pagamento
        cn.Execute(sql)

        'Aggiorna variabile Globale per correzione
        N_transizioneRipartita = NT_RIPARTITA

        ' Runs before rrcd0 is opened again below, because an ADO recordset that is still open
        ' cannot be opened a second time.
        Close_rrcd()

        ' From here a failure goes to the handler, which shows the message, passes on the current
        ' sql text and resumes at the next statement.
        On Error GoTo lggerr
        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & ApriDbSede.NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        ' Keyset cursor with pessimistic locking; the first row by ID that has a company name is
        ' the header.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no named row the method ends here, after the VAT and registration numbers have
        ' already been assigned and written to FE_Temp.
        If rrcd0.EOF = True Then
            rrcd0.Close()
            Exit Sub
        End If
        NomeFile = rrcd0.Fields("Numero").Value

        rrcd0.Close()

        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & ApriDbSede.NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        ' The same query is opened again; the cursor stays on its first row, the header, which
        ' feeds the supplier row and is closed only after that row is saved.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If IsNothing.IsNt(rrcd0.Fields("Causale").Value) = False Then
            ' Description shared by all cost and VAT rows: the header's reason text, or else
            ' company name, " Fatt.", invoice number and document date, cut to 60 characters
            ' either way.
            C_Description = Strings.Left(rrcd0.Fields("Causale").Value, 60)
        Else
            C_Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        End If


        ' rrcd4 is opened on partitadoppia filtered on idtransazione = 0 and used only to append
        ' rows with AddNew and Update; it stays open through the whole loop below and is closed
        ' after it.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Supplier row: it carries the whole document total on the deposit side, with TraIva 1 and
        ' rate and deduction share 0, while the cost and VAT rows below go on the withdrawal side.
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = Data.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = Data_report.Text


        ' NumerofatturaAcquisto keeps the supplier's own invoice number, while NumeroFattura gets
        ' the VAT number stamped on FE_Temp above.
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale


        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
        rrcd4.Fields("numerotransazione").Value = NT_RIPARTITA
        rrcd4.Fields("TraIva").Value = 1
        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
        rrcd4.Fields("Aliquota").Value = 0
        rrcd4.Fields("QuotaDeduzione").Value = 0

        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value

        ' The supplier account comes from the contact in C_Contatto, not from the staged row;
        ' group and project are looked up from that account.
        ContoGiroE = IdContoRiLeggi(C_Contatto)

        rrcd4.Fields("idconto").Value = ContoGiroE
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(ContoGiroE)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(ContoGiroE)
        rrcd4.Fields("idPagamento").Value = C_Pagamento

        ' This replaces the C_Pagamento value set just above with the staged row's idPagamento,
        ' which the earlier UPDATE already made equal to C_Pagamento.
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


        ' Same text as the fallback for C_Description, but this row uses it even when the header
        ' has a reason text.
        Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        rrcd4.Fields("Description").Value = Description

        x = NomeFileImp.Text

        ' Locates the last backslash in the import file path so that only the file name goes into
        ' Ref_Nr.
        NValt = InStr(1, x, "\")

        ' Each pass searches from just after the current backslash; when the search returns 0 the
        ' loop exits, leaving NValt on the last separator found. For "C:\a\b.xml" NValt is 3, then
        ' 5, then the search from 6 finds none and NValt stays 5.
        While IsNothing.IsNt(NValt) = False
            Dim NVAlt1 As Integer
            NVAlt1 = InStr(NValt + 1, x, "\")

            If IsNothing.IsNt(NVAlt1) = False Then
                NValt = NVAlt1
            Else
                Exit While
            End If

        End While

        ' Keeps what follows the last backslash: Right("C:\a\b.xml", 10 - 5) gives "b.xml". With
        ' no backslash NValt is 0 and the whole text is kept; the result, cut to 40 characters,
        ' becomes Ref_Nr on every row of this posting.
        x = Strings.Right(x, Len(x) - NValt)
        x = Strings.Left(x, 40)
        rrcd4.Fields("Ref_Nr").Value = x
        rrcd4.Fields("NrPr").Value = ""

        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0

        ' The document total goes to both the currency pair and the euro pair, on the deposit
        ' side.
        rrcd4.Fields("importodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        rrcd4.Fields("europrelievi").Value = 0

        ' For IdValuta 1001 the currency amounts are set again to the same values, so this block
        ' leaves the supplier row unchanged.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        ' Sign normalisation: a negative amount moves to the opposite side as a positive value, so
        ' both amounts of a pair end non-negative and at most one is non-zero. A total of -122
        ' gives eurodepositi -122, which the next check turns into europrelievi 122 and
        ' eurodepositi 0.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        ' The currency pair is normalised separately in the same way; it ends on the same side as
        ' the euro pair because both start from the same signed value.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0



        ' For IdValuta 1001 the currency pair is copied from the normalised euro pair, so the two
        ' stay equal.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        Dim Iso_Valuta As String
        Dim Stringa_Valuta As String
        Dim SedeCOmpTra2 As Double
        Dim Cambio As Double


        'Calcola Dare Avere   in rendiconto dalla fattura 

        Iso_Valuta = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        ' Currency code, rate and ISO code are worked out once here from the header's currency,
        ' the document date and the header's reporting project, then reused for every cost and VAT
        ' row in the loop.
        Stringa_Valuta = StringaValuta(rrcd4.Fields("IdValuta").Value)
        SedeCOmpTra2 = rrcd4.Fields("idprogettorendiconto").Value
        Cambio = F_TassoRendiconto(Stringa_Valuta, DataDoc.Text, SedeCOmpTra2)

        ' Reporting amounts are currency amounts times Cambio: a deposit of 122 at Cambio 0.8
        ' gives Darerendiconto 97.6 and AvereRendiconto 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio

        rrcd4.Fields("IsoValuta").Value = Iso_Valuta

        ' TassoCambio stores the inverse, so Cambio 0.8 is saved as 1.25; a Cambio of 0 gives no
        ' finite value here.
        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
        ' Saves the supplier row; rrcd4 stays open to receive the rows added in the loop.
        rrcd4.Update()

        ' The header recordset is closed so that rrcd0 can be reopened on the line query.
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & "  F.ID"
        sql = sql & vbCrLf & "  , F.EsigibilitaIVA"
        sql = sql & vbCrLf & "  , F.AliquotaIVAT"
        sql = sql & vbCrLf & "  , F.Numero"
        sql = sql & vbCrLf & "  , F.ImponibileImporto"
        sql = sql & vbCrLf & "  , F.Imposta"
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        ' Quantity and price are aggregated over every staged row whose AliquotaIVA equals this
        ' row's AliquotaIVAT, as the sum of quantities and the average unit price, so two lines
        ' with the same rate receive identical figures.
        sql = sql & vbCrLf & "  , (Select sum(Quantita) from FE_Temp" & ApriDbSede.NomePc & " AS F2"
        sql = sql & vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Quantita "
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbCrLf & "  , (Select AVG(PrezzoUnitario) from FE_Temp" & ApriDbSede.NomePc & " AS F2"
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
        sql = sql & vbCrLf & "  FROM FE_Temp" & ApriDbSede.NomePc & " AS F"
        ' Only rows with a taxable amount are read; each gives one cost row and, when its tax is
        ' non-zero, one or two VAT rows.
        sql = sql & vbCrLf & "  WHERE NOT F.ImponibileImporto IS NULL"
        sql = sql & vbCrLf & "  ORDER BY F.ID"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Dim importoVett As Decimal
        Dim Flg_ripartizione As Boolean
        Dim PercDeduzione As Double


        ' Cost row: the taxable amount goes on the withdrawal side of the row's own account
        ' idconto, with contact 0 and the shared description, Ref_Nr, registration number and VAT
        ' number.
        While rrcd0.EOF = False
            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = DataDoc.Text
            rrcd4.Fields("DataReport").Value = Data_report.Text
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
            rrcd4.Fields("Description").Value = C_Description
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd4.Fields("numerotransazione").Value = NT_RIPARTITA
            rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
            rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
            rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
            rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
            rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
            rrcd4.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            ' Group and project follow the account, so a different idconto on the staged row
            ' changes both.
            rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            ' For accounts that use a badge, the badge of contact C_Contatto is stored and
            ' idContatto stays 0.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("idContatto").Value = 0
            End If


            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


            rrcd4.Fields("Ref_Nr").Value = x
            rrcd4.Fields("NrPr").Value = ""

            rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
            rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
            importoVett = rrcd0.Fields("ImponibileImporto").Value

            rrcd4.Fields("IdProgettoAdmin").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            ' A taxable amount of 100 gives importoprelievi and europrelievi 100; -100 is turned
            ' by the checks below into depositi 100.
            rrcd4.Fields("importoprelievi").Value = importoVett


            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = importoVett


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = importoVett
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
            rrcd4.Fields("definito").Value = 1
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0


            ' Same rate Cambio as on the supplier row: a withdrawal of 100 at 0.8 gives
            ' AvereRendiconto 80.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio

            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio

            rrcd4.Fields("IsoValuta").Value = Iso_Valuta

            rrcd4.Fields("TassoCambio").Value = 1 / Cambio

            ' Each cost row is saved before any VAT row for the same staged line.
            rrcd4.Update()

            ' A line whose Imposta is 0 produces only its cost row.
            If rrcd0.Fields("Imposta").Value <> 0 Then

                'Calcolo quanto è l allocazione presunta legata alla fattura
                Flg_ripartizione = rrcd0.Fields("Deducibile").Value


                ' The split flag starts from the line's Deducibile value, and PercDeduzione is
                ' QuotaDeduzione when present, otherwise 0.
                PercDeduzione = 0
                If IsNothing.IsNt(rrcd0.Fields("QuotaDeduzione").Value) = False Then
                    PercDeduzione = rrcd0.Fields("QuotaDeduzione").Value
                End If

                ' When IsNt reports the share as empty the split flag is cleared, whatever
                ' Deducibile said.
                If IsNothing.IsNt(PercDeduzione) = True Then
                    Flg_ripartizione = False
                End If

                ' A share strictly between 0 and 100 forces the split even when Deducibile is
                ' false: 40 sets the flag, while 100 keeps Deducibile's value.
                If (PercDeduzione > 0 And PercDeduzione < 100) Then

                    Flg_ripartizione = True
                End If


                ' Three outcomes: split with share 100 gives one fully deductible VAT row; split
                ' with any other share gives a deductible row and a non-deductible row; no split
                ' gives one non-deductible row for the whole tax.
                If Flg_ripartizione = True Then


                    If PercDeduzione = 100 Then


                        'Genera l'iva al 100% in rendiconto
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        ' ADO looks up field names without regard to case, so this replaces the
                        ' shared description with the rate text, for example "IVA al 22%" for rate
                        ' 22.
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = NT_RIPARTITA
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = PercDeduzione
                        ' TraIva is assigned twice; Tipo_Iva is the value that is saved.
                        rrcd4.Fields("TraIva").Value = Tipo_Iva
                        rrcd4.Fields("idContatto").Value = 0

                        ' The full tax goes to the account F_IvaAcuisti instead of the line's cost
                        ' account, with group and project looked up from it.
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If


                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                        rrcd4.Fields("Ref_Nr").Value = x
                        rrcd4.Fields("NrPr").Value = ""

                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' The whole Imposta is posted, for example 22 on a taxable 100 at rate 22.
                        importoVett = rrcd0.Fields("Imposta").Value

                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = importoVett


                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = importoVett


                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = importoVett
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
                        rrcd4.Fields("definito").Value = 1
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0


                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio

                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio

                        rrcd4.Fields("IsoValuta").Value = Iso_Valuta

                        rrcd4.Fields("TassoCambio").Value = 1 / Cambio

                        rrcd4.Update()

                    Else

                        'Genera l'iva Pro Quota in rendiconto detraibile
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = NT_RIPARTITA
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = PercDeduzione
                        ' The deductible part is tagged Tipo_IvaPD and keeps the line's own share
                        ' in QuotaDeduzione.
                        rrcd4.Fields("TraIva").Value = Tipo_IvaPD
                        rrcd4.Fields("idContatto").Value = 0

                        ' This part goes to the account F_IvaVendite with the fixed project
                        ' 10000001 rather than a project looked up from the account, and with
                        ' quantity and price 0.
                        rrcd4.Fields("idconto").Value = F_IvaVendite
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = 10000001
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If


                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                        rrcd4.Fields("Ref_Nr").Value = x
                        rrcd4.Fields("NrPr").Value = ""

                        rrcd4.Fields("Quantita").Value = 0
                        rrcd4.Fields("Prezzo").Value = 0
                        ' The deductible amount is taken as stored in QuotaIvaDed, not computed
                        ' here from PercDeduzione, so the split follows whatever FE_Temp holds.
                        importoVett = rrcd0.Fields("QuotaIvaDed").Value

                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = importoVett


                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = importoVett


                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = importoVett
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
                        rrcd4.Fields("definito").Value = 1
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0


                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio

                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio

                        rrcd4.Fields("IsoValuta").Value = Iso_Valuta

                        rrcd4.Fields("TassoCambio").Value = 1 / Cambio

                        rrcd4.Update()
                        ' Second row of the split: the remaining tax goes back onto the line's own
                        ' cost account.
                        rrcd4.AddNew()
                        rrcd4.Fields("dataTransazione").Value = Data.Text
                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = NT_RIPARTITA
                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        ' The share is stored as the complement, so PercDeduzione 40 gives 60
                        ' here; TraIva is set twice and Tipo_IvaND is the value saved.
                        rrcd4.Fields("QuotaDeduzione").Value = 100 - PercDeduzione
                        rrcd4.Fields("TraIva").Value = Tipo_IvaND
                        rrcd4.Fields("idContatto").Value = 0

                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If


                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                        rrcd4.Fields("Ref_Nr").Value = x
                        rrcd4.Fields("NrPr").Value = ""

                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' With Imposta 22 and QuotaIvaDed 8.8 this row carries 13.2, so the two
                        ' VAT rows add up to the full tax.
                        importoVett = rrcd0.Fields("Imposta").Value - rrcd0.Fields("QuotaIvaDed").Value


                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = importoVett


                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = importoVett


                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = importoVett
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
                        rrcd4.Fields("definito").Value = 1
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0


                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio

                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio

                        rrcd4.Fields("IsoValuta").Value = Iso_Valuta

                        rrcd4.Fields("TassoCambio").Value = 1 / Cambio
                        ' In the split case both parts are now saved and nothing is posted to
                        ' F_IvaAcuisti.
                        rrcd4.Update()

                    End If

                Else
                    'nessuna ripartizione indeducibile


                    'Genera l'iva al 100% in rendiconto non detraibile
                    rrcd4.AddNew()
                    ' The whole tax is posted on the line's cost account, tagged Tipo_IvaND;
                    ' QuotaDeduzione keeps PercDeduzione, which in this branch is never strictly
                    ' between 0 and 100.
                    rrcd4.Fields("dataTransazione").Value = Data.Text
                    rrcd4.Fields("dataFattura").Value = DataDoc.Text
                    rrcd4.Fields("DataReport").Value = Data_report.Text
                    rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                    rrcd4.Fields("Description").Value = C_Description
                    rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                    rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                    rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                    rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                    rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                    rrcd4.Fields("numerotransazione").Value = NT_RIPARTITA
                    rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                    rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                    rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                    rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                    rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                    rrcd4.Fields("QuotaDeduzione").Value = PercDeduzione
                    rrcd4.Fields("TraIva").Value = Tipo_IvaND
                    rrcd4.Fields("idContatto").Value = 0

                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                        rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                        rrcd4.Fields("idContatto").Value = 0
                    End If


                    rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

                    rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


                    rrcd4.Fields("Ref_Nr").Value = x
                    rrcd4.Fields("NrPr").Value = ""

                    rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                    rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                    ' For example, Imposta 22 becomes importoprelievi 22 on idconto, added to the
                    ' cost row's taxable amount on the same account.
                    importoVett = rrcd0.Fields("Imposta").Value

                    rrcd4.Fields("IdProgettoAdmin").Value = 0

                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = importoVett


                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = importoVett


                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = importoVett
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
                    rrcd4.Fields("definito").Value = 1
                    rrcd4.Fields("Correzione").Value = 0
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0


                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Cambio

                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Cambio

                    rrcd4.Fields("IsoValuta").Value = Iso_Valuta

                    rrcd4.Fields("TassoCambio").Value = 1 / Cambio

                    rrcd4.Update()

                End If


            End If

            ' Moves to the next staged line; rrcd4 keeps collecting rows under the same
            ' registration number.
            rrcd0.MoveNext()
        End While

        ' Both recordsets are closed before the cleanup statements, which work on the table
        ' directly.
        rrcd4.Close()
        rrcd0.Close()

        Close_rrcd()


        ' The filter names no registration, so any ledger row whose four amounts are all zero is
        ' removed, not only rows from this posting; a supplier row for a zero total or a cost row
        ' for a zero taxable amount goes here.
        sql = "Delete from Partitadoppia where (ImportoDepositi = 0) AND (ImportoPrelievi = 0) AND (EuroDepositi = 0) AND (EuroPrelievi = 0)"
        cn.Execute(sql)

        ' The follow-up calls come only after all ledger rows are saved.
        SalvaAnagrafica()

        MemorizzaData()


        'Aggiorna il tutto in Loco
        P_AggiornaLoco(NT_RIPARTITA, Identificasede.Id_SedeGlobale)
        ' Like the call before it and the check after it, this takes the registration number and
        ' global site id, which identify the rows just written.
        AggiornaScadenziari(NT_RIPARTITA, Identificasede.Id_SedeGlobale, False)

        CheckDifferenceReportNTransazione(NT_RIPARTITA, Identificasede.Id_SedeGlobale)


        ' Puts back the default mouse cursor once the posting work is done.
        Me.Cursor = Cursors.Default

        Close_rrcd()


        'Elimina vuote
        On Error GoTo lggerr
        ' Like the zero-amount cleanup, this covers the whole table: any ledger row missing its
        ' transaction date, report date or registration number is deleted.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        cn.Execute(sql)

        ' A normal run leaves here so that the handler code below is not reached.
        Exit Sub

lggerr:
        ' The handler shows the error text and passes on the last sql string built, which belongs
        ' to an earlier step when the failure happened in a field assignment.
        MsgBox(Err.Description)

        SalvaInTxtComando(sql)
        ' Execution resumes at the statement after the failing one, so a failure can leave a row
        ' partly filled while the method carries on to the end.
        Resume Next

    End Sub

End Class
