' Posts an imported invoice, staged in the per-PC table FE_Temp plus NomePc, as one double-entry
' transaction in Partitadoppia. The routine first stamps every staging row with the VAT number,
' the transaction number, the site and the payment. It then writes one counterpart line for the
' document total on the contact's account. For each staging row that has a taxable amount, it
' writes a taxable line and one or two VAT lines, depending on deductibility. Every line goes
' through the same sign flip and reporting-rate conversion, using one rate taken from the
' counterpart line. Partitadoppia is then cleaned up, and the follow-up routines run with the
' transaction number and site.
Imports ADODB

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through state shared with the rest of the form: the connection cn, the recordsets
    ''' rrcd0 and rrcd4, the text in sql, the C_ fields and the date and file-name controls. The VAT
    ''' number and the transaction number must be assigned and stamped into the staging table first,
    ''' because every ledger line reads NumeroFatturaIVA back from there. Ledger rows are saved one
    ''' at a time with Update.
    ''' </summary>
    Private Sub LggRegistraV()
        ' Any error goes to Trannuovo, which shows the message and ends the routine.
        On Error GoTo Trannuovo

        ' Filled by AggiornaProgressivoIva. The code never reads it directly for the ledger: it is
        ' written to the staging table and then read back as NumeroFatturaIVA.
        Dim NumFatturaIva As Double
        ' Filled by AggiornaProgressivoPrimaNota. It is the key that ties every ledger line of
        ' this posting together, and it is passed to each follow-up routine at the end.
        Dim NumTransizione As Long
        Dim IdConto As Double
        Dim Descrizione As String
        Dim L As String
        Dim k As Integer
        Dim K1 As Integer
        Dim Prog As Object
        Dim valuta As String
        Dim TassoRendiresovalutaTransazione As String
        Dim IdRendiconto As Double
        ' Reporting rate, computed once from the counterpart line's currency, the document date
        ' and the reporting project. The same value is then reused for every taxable and VAT line.
        Dim Xrel As Double
        ' Amount of the line being built. A Decimal, so the sums written to the amount columns
        ' keep their cents.
        Dim m_Double As Decimal
        Dim Deducibile As Boolean
        Dim QuotaDeduzione As Double

        ' Only the row with ID 1 gets the payment here; a later update without a WHERE clause sets
        ' it on all rows.
        If Not IsNt(C_Pagamento) Then

            sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
            cn.Execute(sql)
        End If
        ' The site id is needed for the staging stamp, for every ledger row and for the follow-up
        ' calls, so it is resolved before any of them.
        If IsNt(Identificasede.Id_SedeGlobale) Then

            Identificasede.IdSedeGlobal()
        End If
        ' The VAT number comes from the VAT section and type in use. Without one (no such section,
        ' or a type it does not number) the posting ends here, before any ledger row is written.
        Call AggiornaProgressivoIva(Sezionale_Iva, Tipoiva, NumFatturaIva)
        If IsNt(NumFatturaIva) Then
            MsgBox("Numero IVA non assegnato: controllare sezionale e tipo IVA")
            Exit Sub
        End If
        ' No WHERE clause, so every staging row gets the same VAT number. The ledger lines copy it
        ' from NumeroFatturaIVA.
        EseguiSqlComm("Update  FE_Temp" & NomePc & "  set numerofatturaIVA = " & NumFatturaIva)

        ' The transaction number is taken only after a VAT number exists, so a posting stopped by
        ' the check above leaves it untouched.
        Call AggiornaProgressivoPrimaNota(NumTransizione)


        MsgBox("Num. Reg. " & NumTransizione)

        ' Also has no WHERE clause: all staging rows share the transaction number and the current
        ' site.
        sql = " " & "UPDATE FE_Temp" & NomePc & " SET NumeroTransazione =" & NumTransizione & ", IdSede = " & Identificasede.Id_SedeGlobale
        cn.Execute(sql)
        sql = " " & "UPDATE FE_Temp" & NomePc & " SET idPagamento =" & C_Pagamento
        cn.Execute(sql)
        ' Hands the transaction number to other code through the shared N_transizioneRipartita.
        N_transizioneRipartita = NumTransizione
        ' Frees the shared recordsets before rrcd0 is opened again below.
        Close_rrcd()

        On Error GoTo Trannuovo


        Dim m_general_3cifre As String
        ' Rows with a company name hold the document header. If there are none, the routine ends
        ' before writing to Partitadoppia, although the staging table has already been stamped.
        sql = " Select "
        sql = sql + vbCrLf & " *"
        sql = sql + vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql + vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql + vbCrLf & " ORDER BY ID"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        m_general_3cifre = rrcd0.Fields("Numero").Value

        rrcd0.Close()

        ' The same query is reopened, and only its first row by ID feeds the description and the
        ' counterpart line.
        sql = " Select "
        sql = sql + vbCrLf & " *"
        sql = sql + vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql + vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql + vbCrLf & " ORDER BY ID"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' C_Description, capped at 60 characters, labels every taxable and VAT line. Causale is
        ' used when present; otherwise the text is company name, " Fatt.", document number and
        ' document date.
        If Not IsNt(rrcd0.Fields("Causale").Value) Then
            C_Description = Strings.Left(rrcd0.Fields("Causale").Value, 60)
        Else
            C_Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)

        End If
        ' rrcd4 serves only as the target for AddNew and Update on Partitadoppia. No row it
        ' returns is read, and it stays open for every line of the posting.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()

        ' Counterpart line: it carries the contact, and the whole document total as a single
        ' amount.
        rrcd4.Fields("dataTransazione").Value = Data.Text

        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = Data_report.Text
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value()
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = (rrcd0.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IdSedeCompetenza").Value = (rrcd0.Fields("IdSedeComp").Value)
        rrcd4.Fields("IdSedeAmm").Value = (rrcd0.Fields("IdSedeAmm").Value)


        rrcd4.Fields("numerotransazione").Value = NumTransizione

        ' The counterpart line has TraIva 1, and zero rate and deduction share, whatever the
        ' staging row holds.
        rrcd4.Fields("TraIva").Value = 1
        rrcd4.Fields("SezIva").Value = (rrcd0.Fields("Seziva").Value)
        rrcd4.Fields("TipoIva").Value = (rrcd0.Fields("TipoIva").Value)
        rrcd4.Fields("NumeroFattura").Value = (rrcd0.Fields("NumeroFatturaIVA").Value)

        rrcd4.Fields("Aliquota").Value = 0
        rrcd4.Fields("QuotaDeduzione").Value = 0
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value
        ' The account comes from the contact in C_Contatto; group and project are both derived
        ' from that account.
        IdConto = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("idconto").Value = IdConto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(IdConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(IdConto)
        ' The value from the staging row replaces C_Pagamento, so the stored payment is the row's
        ' own idPagamento.
        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        ' This description is always composed from company, number and date, even when Causale
        ' gave C_Description a different text.
        Descrizione = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        rrcd4.Fields("Description").Value = Descrizione

        ' Keeps only the part of the import file path after its last backslash, at most 40
        ' characters, as Ref_Nr for every line. Example: for "C:\Fatture\IT01_abc.xml" the
        ' backslashes are at positions 3 and 11, so k ends at 11; the length is 23, so the right
        ' 12 characters give "IT01_abc.xml".
        L = NomeFileImp.Text
        k = InStr(1, L, "\")
        ' Each pass searches for the next backslash after k. The loop stops when IsNt is true for
        ' the result, leaving k on the last backslash found.
        Do While True
            If Not IsNt(k) Then
                K1 = InStr(k + 1, L, "\")

                If Not IsNt(K1) Then
                    k = K1
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        L = Strings.Right(L, Len(L) - k)
        L = Strings.Left(L, 40)
        rrcd4.Fields("Ref_Nr").Value = L
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0

        ' The document total goes into the deposit columns, which later feed Darerendiconto.
        rrcd4.Fields("importodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        ' A negative amount moves, as a positive value, to the opposite column of its pair.
        ' Example: a total of -122 gives eurodepositi -122; the next check sets europrelievi to
        ' 122 and eurodepositi to 0. The euro and importo pairs are handled separately, in this
        ' order.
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
        rrcd4.Fields("definito").Value = 1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For IdValuta 1001 the importo columns are made equal to the euro columns after the sign
        ' flip.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' The ISO code is taken from the reporting project's currency. The rate is looked up with
        ' the line's currency string, the document date and the reporting project; CDate fails on
        ' a date text it cannot parse, which goes to Trannuovo.
        Prog = F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value)
        valuta = F_ValutaIso(Prog)
        TassoRendiresovalutaTransazione = StringaValuta(rrcd4.Fields("IdValuta").Value)
        IdRendiconto = rrcd4.Fields("idprogettorendiconto").Value
        Xrel = F_TassoRendiconto(TassoRendiresovalutaTransazione, CDate(DataDoc.Text), IdRendiconto)

        ' Reporting amounts are the line amounts times Xrel, and TassoCambio stores the inverse.
        ' Example: Xrel 0.5 and importodepositi 122 give Darerendiconto 61 and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Xrel
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Xrel
        rrcd4.Fields("IsoValuta").Value = valuta
        rrcd4.Fields("TassoCambio").Value = 1 / Xrel
        ' Saves the counterpart line at once. It stays in Partitadoppia even if a later step
        ' fails.
        rrcd4.Update()
        rrcd0.Close()

        ' Quantita and Prezzo are aggregated per VAT rate over the whole staging table: the sum of
        ' quantities and the average unit price of all rows whose AliquotaIVA equals this row's
        ' AliquotaIVAT. Example: item rows at 22 with quantities 2 and 3 give Quantita 5.
        sql = " SELECT"
        sql = sql + vbCrLf & "  F.ID"
        sql = sql + vbCrLf & "  , F.EsigibilitaIVA"
        sql = sql + vbCrLf & "  , F.AliquotaIVAT"
        sql = sql + vbCrLf & "  , F.Numero"
        sql = sql + vbCrLf & "  , F.ImponibileImporto"
        sql = sql + vbCrLf & "  , F.Imposta"
        sql = sql + vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql + vbCrLf & "  , (Select sum(Quantita) from FE_Temp" & NomePc & " AS F2"
        sql = sql + vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Quantita "
        sql = sql + vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql + vbCrLf & "  , (Select AVG(PrezzoUnitario) from FE_Temp" & NomePc & " AS F2"
        sql = sql + vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Prezzo"
        sql = sql + vbCrLf & "  , F.IdProgetto"
        sql = sql + vbCrLf & "  , F.idprogettorendiconto"
        sql = sql + vbCrLf & "  , F.IdConto"
        sql = sql + vbCrLf & "  , F.IdValuta"
        sql = sql + vbCrLf & "  , F.IdGruppo"
        sql = sql + vbCrLf & "  , F.IdPagamento"
        sql = sql + vbCrLf & "  , F.IdSedeComp"
        sql = sql + vbCrLf & "  , F.IdSedeamm"
        sql = sql + vbCrLf & "  , F.SezIva"
        sql = sql + vbCrLf & "  , F.TipoIva"
        sql = sql + vbCrLf & "  , F.IdTraiva"
        sql = sql + vbCrLf & "  , F.IdContoIva"
        sql = sql + vbCrLf & "  , F.QuotaDeduzione"
        sql = sql + vbCrLf & "  , F.Deducibile "
        sql = sql + vbCrLf & "  , F.QuotaIvaDed "
        sql = sql + vbCrLf & "  , F.NumeroFatturaIVA "
        sql = sql + vbCrLf & "  FROM FE_Temp" & NomePc & " AS F"
        ' Only rows with a taxable amount are posted. Each one yields a taxable line plus, when
        ' Imposta is not zero, one or two VAT lines.
        sql = sql + vbCrLf & "  WHERE NOT F.ImponibileImporto IS NULL"
        sql = sql + vbCrLf & "  ORDER BY F.ID"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do While Not rrcd0.EOF
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = Data.Text

            rrcd4.Fields("dataFattura").Value = DataDoc.Text
            rrcd4.Fields("DataReport").Value = Data_report.Text
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value()
            rrcd4.Fields("Description").Value = C_Description
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = (rrcd0.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = (rrcd0.Fields("IdSedeComp").Value)
            rrcd4.Fields("IdSedeAmm").Value = (rrcd0.Fields("IdSedeAmm").Value)

            rrcd4.Fields("numerotransazione").Value = NumTransizione
            rrcd4.Fields("TraIva").Value = (rrcd0.Fields("IdTraiva").Value)
            rrcd4.Fields("SezIva").Value = (rrcd0.Fields("Seziva").Value)
            rrcd4.Fields("TipoIva").Value = (rrcd0.Fields("TipoIva").Value)
            rrcd4.Fields("NumeroFattura").Value = (rrcd0.Fields("NumeroFatturaIVA").Value)

            rrcd4.Fields("Aliquota").Value = (rrcd0.Fields("AliquotaIvaT").Value)
            rrcd4.Fields("QuotaDeduzione").Value = (rrcd0.Fields("QuotaDeduzione").Value)
            ' Detail lines carry no contact; only the counterpart line does.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idconto").Value = (rrcd0.Fields("idconto").Value)
            rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            ' For accounts that use a badge, the contact's badge is stored on the line and the
            ' contact stays 0.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("idContatto").Value = 0

            End If
            rrcd4.Fields("idPagamento").Value = (rrcd0.Fields("idPagamento").Value)
            rrcd4.Fields("IdValuta").Value = (rrcd0.Fields("IdValuta").Value)
            rrcd4.Fields("Ref_Nr").Value = L
            rrcd4.Fields("NrPr").Value = ""
            rrcd4.Fields("Quantita").Value = (rrcd0.Fields("Quantita").Value)
            rrcd4.Fields("Prezzo").Value = (rrcd0.Fields("Prezzo").Value)



            ' The taxable amount goes into the withdrawal columns, opposite the counterpart line.
            ' A negative amount ends up in the deposit columns after the sign flip below.
            m_Double = (rrcd0.Fields("ImponibileImporto").Value)
            rrcd4.Fields("IdProgettoAdmin").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = m_Double
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = m_Double

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = m_Double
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
            rrcd4.Fields("definito").Value = 1
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Xrel
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Xrel
            rrcd4.Fields("IsoValuta").Value = valuta
            rrcd4.Fields("TassoCambio").Value = 1 / Xrel
            rrcd4.Update()

            ' A row with zero Imposta gets only its taxable line.
            If rrcd0.Fields("Imposta").Value <> 0 Then
                ' The row's flag is read first, and a null share counts as 0. IsNt on the share
                ' can clear the flag; a share strictly between 0 and 100 then sets it whatever the
                ' row said.
                Deducibile = rrcd0.Fields("Deducibile").Value
                QuotaDeduzione = 0
                If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                    QuotaDeduzione = rrcd0.Fields("QuotaDeduzione").Value
                End If
                If IsNt(QuotaDeduzione) Then
                    Deducibile = False
                End If
                If QuotaDeduzione > 0 And QuotaDeduzione < 100 Then
                    Deducibile = True
                End If
                If Deducibile Then
                    ' A share of exactly 100 gives one VAT line for the whole Imposta on the
                    ' F_IvaVendite account. Any other share with Deducibile set splits the tax
                    ' into two lines.
                    If QuotaDeduzione = 100 Then
                        ' Single VAT line: the whole Imposta, on the account from F_IvaVendite.
                        rrcd4.AddNew()

                        rrcd4.Fields("dataTransazione").Value = Data.Text

                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value()
                        rrcd4.Fields("Description").Value = C_Description

                        ' ADO field names ignore case, so this replaces C_Description. The line's
                        ' description ends up as "IVA al " followed by the rate and "%".
                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = (rrcd0.Fields("idprogettorendiconto").Value)
                        rrcd4.Fields("IdSedeCompetenza").Value = (rrcd0.Fields("IdSedeComp").Value)
                        rrcd4.Fields("IdSedeAmm").Value = (rrcd0.Fields("IdSedeAmm").Value)
                        rrcd4.Fields("numerotransazione").Value = NumTransizione
                        rrcd4.Fields("SezIva").Value = (rrcd0.Fields("Seziva").Value)
                        rrcd4.Fields("TipoIva").Value = (rrcd0.Fields("TipoIva").Value)
                        rrcd4.Fields("NumeroFattura").Value = (rrcd0.Fields("NumeroFatturaIVA").Value)

                        rrcd4.Fields("TraIva").Value = (rrcd0.Fields("IdTraiva").Value)
                        rrcd4.Fields("Aliquota").Value = (rrcd0.Fields("AliquotaIvaT").Value)
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDeduzione
                        ' Replaces the IdTraiva value set just above, so the line keeps
                        ' Tipo_Iva().
                        rrcd4.Fields("TraIva").Value = Tipo_Iva()
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = F_IvaVendite()
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0

                        End If
                        rrcd4.Fields("idPagamento").Value = (rrcd0.Fields("idPagamento").Value)
                        rrcd4.Fields("IdValuta").Value = (rrcd0.Fields("IdValuta").Value)
                        rrcd4.Fields("Ref_Nr").Value = L
                        rrcd4.Fields("NrPr").Value = ""

                        rrcd4.Fields("Quantita").Value = (rrcd0.Fields("Quantita").Value)
                        rrcd4.Fields("Prezzo").Value = (rrcd0.Fields("Prezzo").Value)

                        ' The full tax of the staging row, in the withdrawal columns.
                        m_Double = (rrcd0.Fields("Imposta").Value)
                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = m_Double
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = m_Double
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = m_Double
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
                        rrcd4.Fields("definito").Value = 1
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Xrel
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Xrel
                        rrcd4.Fields("IsoValuta").Value = valuta
                        rrcd4.Fields("TassoCambio").Value = 1 / Xrel

                        rrcd4.Update()

                    Else
                        ' The split's first line puts the deductible part, QuotaIvaDed, on the
                        ' F_IvaVendite account with TraIva from Tipo_IvaPD. It uses the fixed
                        ' project id set below, and zero quantity and price.
                        rrcd4.AddNew()

                        rrcd4.Fields("dataTransazione").Value = Data.Text

                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value()
                        rrcd4.Fields("Description").Value = C_Description

                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = (rrcd0.Fields("idprogettorendiconto").Value)
                        rrcd4.Fields("IdSedeCompetenza").Value = (rrcd0.Fields("IdSedeComp").Value)
                        rrcd4.Fields("IdSedeAmm").Value = (rrcd0.Fields("IdSedeAmm").Value)
                        rrcd4.Fields("numerotransazione").Value = NumTransizione

                        rrcd4.Fields("SezIva").Value = (rrcd0.Fields("Seziva").Value)
                        rrcd4.Fields("TipoIva").Value = (rrcd0.Fields("TipoIva").Value)
                        rrcd4.Fields("NumeroFattura").Value = (rrcd0.Fields("NumeroFatturaIVA").Value)

                        rrcd4.Fields("Aliquota").Value = (rrcd0.Fields("AliquotaIvaT").Value)
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDeduzione
                        rrcd4.Fields("TraIva").Value = Tipo_IvaPD()
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = F_IvaVendite()
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = 10000001
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0

                        End If
                        rrcd4.Fields("idPagamento").Value = (rrcd0.Fields("idPagamento").Value)
                        rrcd4.Fields("IdValuta").Value = (rrcd0.Fields("IdValuta").Value)
                        rrcd4.Fields("Ref_Nr").Value = L
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = 0
                        rrcd4.Fields("Prezzo").Value = 0
                        ' QuotaIvaDed is taken as stored in the staging row; it is not recomputed
                        ' from the share.
                        m_Double = (rrcd0.Fields("QuotaIvaDed").Value)
                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = m_Double
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = m_Double
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = m_Double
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
                        rrcd4.Fields("definito").Value = 1
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Xrel
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Xrel
                        rrcd4.Fields("IsoValuta").Value = valuta
                        rrcd4.Fields("TassoCambio").Value = 1 / Xrel
                        rrcd4.Update()

                        ' The split's second line puts the rest of the tax on the row's own
                        ' account, with TraIva from Tipo_IvaND and the complementary share.
                        rrcd4.AddNew()

                        rrcd4.Fields("dataTransazione").Value = Data.Text

                        rrcd4.Fields("dataFattura").Value = DataDoc.Text
                        rrcd4.Fields("DataReport").Value = Data_report.Text
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value()
                        rrcd4.Fields("Description").Value = C_Description

                        rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = (rrcd0.Fields("idprogettorendiconto").Value)
                        rrcd4.Fields("IdSedeCompetenza").Value = (rrcd0.Fields("IdSedeComp").Value)
                        rrcd4.Fields("IdSedeAmm").Value = (rrcd0.Fields("IdSedeAmm").Value)

                        rrcd4.Fields("numerotransazione").Value = NumTransizione
                        rrcd4.Fields("TraIva").Value = (rrcd0.Fields("IdTraiva").Value)
                        rrcd4.Fields("SezIva").Value = (rrcd0.Fields("Seziva").Value)
                        rrcd4.Fields("TipoIva").Value = (rrcd0.Fields("TipoIva").Value)
                        rrcd4.Fields("NumeroFattura").Value = (rrcd0.Fields("NumeroFatturaIVA").Value)

                        rrcd4.Fields("Aliquota").Value = (rrcd0.Fields("AliquotaIvaT").Value)
                        ' Example: a share of 40 is stored here as 60.
                        rrcd4.Fields("QuotaDeduzione").Value = 100 - QuotaDeduzione
                        rrcd4.Fields("TraIva").Value = Tipo_IvaND()
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = (rrcd0.Fields("idconto").Value)
                        rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0

                        End If
                        rrcd4.Fields("idPagamento").Value = (rrcd0.Fields("idPagamento").Value)
                        rrcd4.Fields("IdValuta").Value = (rrcd0.Fields("IdValuta").Value)
                        rrcd4.Fields("Ref_Nr").Value = L
                        rrcd4.Fields("NrPr").Value = ""

                        rrcd4.Fields("Quantita").Value = (rrcd0.Fields("Quantita").Value)
                        rrcd4.Fields("Prezzo").Value = (rrcd0.Fields("Prezzo").Value)

                        ' Example: Imposta 22 and QuotaIvaDed 8.8 leave 13.2 for this line, so the
                        ' two lines add up to the full tax.
                        m_Double = (rrcd0.Fields("Imposta").Value) - (rrcd0.Fields("QuotaIvaDed").Value)
                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = m_Double
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = m_Double
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = 0
                            rrcd4.Fields("importoprelievi").Value = m_Double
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
                        rrcd4.Fields("definito").Value = 1
                        rrcd4.Fields("Correzione").Value = 0
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Xrel
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Xrel
                        rrcd4.Fields("IsoValuta").Value = valuta
                        rrcd4.Fields("TassoCambio").Value = 1 / Xrel
                        rrcd4.Update()
                    End If
                Else
                    ' Not deductible: the whole Imposta goes to the row's own account, with TraIva
                    ' from Tipo_IvaND and the share as read (0 when null).
                    rrcd4.AddNew()

                    rrcd4.Fields("dataTransazione").Value = Data.Text

                    rrcd4.Fields("dataFattura").Value = DataDoc.Text
                    rrcd4.Fields("DataReport").Value = Data_report.Text
                    rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value()
                    rrcd4.Fields("Description").Value = C_Description

                    rrcd4.Fields("description").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                    rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
                    rrcd4.Fields("idprogettorendiconto").Value = (rrcd0.Fields("idprogettorendiconto").Value)
                    rrcd4.Fields("IdSedeCompetenza").Value = (rrcd0.Fields("IdSedeComp").Value)
                    rrcd4.Fields("IdSedeAmm").Value = (rrcd0.Fields("IdSedeAmm").Value)
                    rrcd4.Fields("numerotransazione").Value = NumTransizione
                    rrcd4.Fields("TraIva").Value = (rrcd0.Fields("IdTraiva").Value)
                    rrcd4.Fields("SezIva").Value = (rrcd0.Fields("Seziva").Value)
                    rrcd4.Fields("TipoIva").Value = (rrcd0.Fields("TipoIva").Value)
                    rrcd4.Fields("NumeroFattura").Value = (rrcd0.Fields("NumeroFatturaIVA").Value)

                    rrcd4.Fields("Aliquota").Value = (rrcd0.Fields("AliquotaIvaT").Value)
                    rrcd4.Fields("QuotaDeduzione").Value = QuotaDeduzione
                    ' Replaces the IdTraiva value set a few lines earlier.
                    rrcd4.Fields("TraIva").Value = Funzione_Iva.Tipo_IvaND()
                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("idconto").Value = (rrcd0.Fields("idconto").Value)
                    rrcd4.Fields("idGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                        rrcd4.Fields("idContatto").Value = 0

                    End If
                    rrcd4.Fields("idPagamento").Value = (rrcd0.Fields("idPagamento").Value)
                    rrcd4.Fields("IdValuta").Value = (rrcd0.Fields("IdValuta").Value)
                    rrcd4.Fields("Ref_Nr").Value = L
                    rrcd4.Fields("NrPr").Value = ""

                    rrcd4.Fields("Quantita").Value = (rrcd0.Fields("Quantita").Value)
                    rrcd4.Fields("Prezzo").Value = (rrcd0.Fields("Prezzo").Value)
                    m_Double = (rrcd0.Fields("Imposta").Value)
                    rrcd4.Fields("IdProgettoAdmin").Value = 0

                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = m_Double
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = m_Double
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = m_Double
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
                    rrcd4.Fields("definito").Value = 1
                    rrcd4.Fields("Correzione").Value = 0
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Xrel
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Xrel
                    rrcd4.Fields("IsoValuta").Value = valuta
                    rrcd4.Fields("TassoCambio").Value = 1 / Xrel
                    rrcd4.Update()

                End If
            End If

            ' Moves to the next staging row. All lines written so far remain saved.
            rrcd0.MoveNext()
        Loop
        ' All ledger lines are written at this point, so the recordsets are released before the
        ' cleanup and follow-up steps.
        rrcd4.Close()
        rrcd0.Close()
        Close_rrcd()

        ' Not limited to this transaction: every Partitadoppia row with all four amounts at zero
        ' is deleted. That includes any zero taxable or VAT line just written.
        sql = "Delete from Partitadoppia " & _
                            "where (ImportoDepositi = 0) AND (ImportoPrelievi = 0) AND (EuroDepositi = 0) AND (EuroPrelievi = 0)"
        cn.Execute(sql)


        ' These steps run only after every line is saved and the zero lines are removed. Each gets
        ' the same transaction number and site.
        SalvaAnagrafica()
        MemorizzaData()

        Call CreaViewes_14.P_AggiornaLoco(NumTransizione, Identificasede.Id_SedeGlobale)

        Call AggiornaScadenziari(NumTransizione, Identificasede.Id_SedeGlobale, False)
        Call CheckDifferenceReportNTransazione(NumTransizione, Identificasede.Id_SedeGlobale)
        ' Restores the default mouse cursor once the follow-up routines have returned.
        Cursor = Cursors.Default
        Close_rrcd()

        On Error GoTo Trannuovo
        ' Also table-wide: it removes any Partitadoppia row that lacks the transaction date, the
        ' report date or the transaction number.
        sql = "Delete from Partitadoppia" &
              " where datatransazione is NULL or datareport is null or numerotransazione is null"
        cn.Execute(sql)
        Exit Sub

Trannuovo:
        ' Shows the error and passes the last SQL text to SalvaInTxtComando. The routine then
        ' stops, so no further lines or steps are written; a line still being added is dropped
        ' and the recordsets are closed.
        MsgBox(Err.Description)
        ' sql holds whichever statement was last built, which may be a query rather than the step
        ' that failed.
        SalvaInTxtComando(sql)
        ' Resume clears the error state before the cleanup runs.
        Resume Chiudi
Chiudi:
        ' Errors are ignored from here on, so CancelUpdate with no pending row and closing
        ' recordsets that are already closed do not raise again.
        On Error Resume Next
        ' Lines already saved with Update stay in Partitadoppia; only an unsaved line is
        ' cancelled.
        rrcd4.CancelUpdate()
        Close_rrcd()

    End Sub


End Class
