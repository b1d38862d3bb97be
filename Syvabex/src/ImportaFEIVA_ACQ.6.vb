' Turns a parsed purchase e-invoice, held in form-level C_ variables and arrays, into rows of the
' per-workstation staging table FE_Temp plus NomePc, fills the form's fields, and corrects
' line-level VAT so that each rate adds up to its summary tax. It also prepares raw XML text held
' in FatturaEl_ plus NomePc: PulisciTestoXML strips unwanted characters and then calls
' SpezzaTestoXML, which cuts the text into one record per tag boundary. All methods share the
' connection cn, the recordsets rrcd0 and rrcd1, and the variables Stringa and i. Each method
' opens and closes those recordsets itself.
Imports ADODB

Partial Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form
	
	 '' per fattura elettronica XML
    Private Sub SalvaRighe()
        'Variante a gestione automatica -18-08-2014
        On Error GoTo errore
        ' The currency id is looked up by ISO code before the resume-next section, so a failure
        ' here jumps straight to errore.
        C_Valuta = CaricaLikeStr("Valute", "ID", "Descrizione", C_ISOVal)

        ' The invoice date becomes the transaction date and fills every date box on the form.
        C_DataTransazione = C_Data
        DataDoc.Text = C_Data
        Data.Text = C_Data
        Data_report.Text = C_Data
        ' Contact lookups run with errors ignored, so a failed lookup leaves C_Contatto empty
        ' instead of aborting the import.
        On Error Resume Next
        ' The contact is searched first by VAT number, then by fiscal code, then by company name,
        ' and each step runs only while no contact has been found.
        If IsNt(C_Contatto) Then

            Stringa = C_Codice
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "PartitaIva", Stringa)

        End If
        If IsNt(C_Contatto) Then
            Stringa = C_CodiceFiscale
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "Codicefiscale", Stringa)

        End If
        ' For an individual supplier, "surname name" is built and used as the company name only
        ' when no company name was read.
        C_NomeCognome = ""
        If Not IsNt(C_cognome) Then
            C_NomeCognome = C_cognome
        End If
        If Not IsNt(C_Nome) Then
            C_NomeCognome = C_NomeCognome & " " & C_Nome
        End If
        If Not IsNt(C_NomeCognome) Then

            If IsNt(C_NomeSocietà) Then
                C_NomeSocietà = C_NomeCognome
            End If
        End If

        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_NomeSocietà)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "NomeSocietà", Stringa)
        End If
        On Error GoTo errore
        ' The withholding and fund account ids found here are stored later on row 1 as IdContoRF
        ' and IdContoCassa.
        If Not IsNt(C_Contatto) Then
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            C_ContoIrpef = FF_Irpef(C_Contatto)
            C_ContoCassa = FF_InpsP(C_Contatto)
        End If

        With rrcd0
            ' Picks the lowest IdStato whose national id starts with C_Nazione, with quotes
            ' doubled for the SQL literal, and falls back to 0 when no state matches.
            .Open("SELECT * From Stati where IdNazionaleStato like '" & Replace(C_Nazione, "'", "''") & "%' order by IdStato", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                C_StatoAn = .Fields("idstato").Value
            Else
                C_StatoAn = 0
            End If

            .Close()
        End With

        TFatt.Text = FormatNumber(C_ImportoTotaleDocumento, 2)
        ' The table name carries the NomePc suffix, so each workstation writes to its own staging
        ' table.
        sql = "SELECT * FROM  FE_Temp" & NomePc
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' One row is added per invoice line, 1 to F. Id equals the line index, and both the
            ' second pass and the DELETE below rely on that.
            For i = 1 To F

                .AddNew()

                .Fields("Id").Value = i


                If i = 1 Then
                    .Fields("IdPaese").Value = C_IdPaese
                    .Fields("IdCodice").Value = C_Codice
                    .Fields("FormatoTrasmissione").Value = C_FormatoTrasmissione
                    .Fields("CodiceDestinatario").Value = C_CodiceDestinatario
                    .Fields("PartitaIva").Value = C_Codice
                    .Fields("CodiceFiscale").Value = C_CodiceFiscale
                    .Fields("NomeSocietà").Value = C_NomeSocietà
                    .Fields("Indirizzo").Value = C_Indirizzo
                    .Fields("CAP").Value = C_CAP
                    .Fields("Città").Value = C_Città
                    .Fields("StatoOProvincia").Value = C_StatoOProvincia
                    .Fields("Nazione").Value = C_Nazione
                    .Fields("IdPaesePIVA").Value = C_IdPaese1
                    .Fields("IdParIvaC").Value = C_IdParIvaC

                    .Fields("TipoDocumento").Value = C_TipoDocumento
                    .Fields("ISOVal").Value = C_ISOVal
                    .Fields("Data").Value = C_Data
                    .Fields("Numero").Value = C_Numero
                    .Fields("ImportoTotaleDocumento").Value = C_ImportoTotaleDocumento
                    .Fields("Causale").Value = C_Causale

                    Stringa = i


                    .Fields("NumeroLinea").Value = C_NumeroLinea(i)
                    .Fields("Descrizione").Value = C_Descrizione(i)
                    .Fields("Quantita").Value = C_Quantita(i)
                    .Fields("PrezzoUnitario").Value = C_PrezzoUnitario(i)
                    .Fields("PrezzoTotale").Value = C_PrezzoTotale(i)
                    .Fields("AliquotaIVA").Value = C_AliquotaIVA(i)
                    ' QuotaIVA is the VAT computed per line, e.g. a total of 100 at rate 22 gives
                    ' 22. The adjustment at the end may change it.
                    .Fields("QuotaIVA").Value = C_PrezzoTotale(i) * C_AliquotaIVA(i) / 100
                    ' Row 1 temporarily gets summary entry 1, with DBNull replaced by 0. The
                    ' second pass rewrites these fields.
                    .Fields("AliquotaIVAT").Value = C_AliquotaIVA(1)
                    If IsDBNull(C_ImponibileImporto(1)) Then
                        C_ImponibileImporto(1) = 0
                    End If
                    Stringa = C_ImponibileImporto(1)

                    .Fields("ImponibileImporto").Value = C_ImponibileImporto(1)
                    If IsDBNull(C_Imposta(1)) Then
                        C_Imposta(1) = 0
                    End If
                    .Fields("Imposta").Value = C_Imposta(1)
                    .Fields("EsigibilitaIVA").Value = C_EsigibilitaIVA(i)
                    .Fields("RiferimentoNormativo").Value = C_RiferimentoNormativo(i)
                    .Fields("CondizioniPagamento").Value = C_CondizioniPagamento
                    .Fields("ModalitaPagamento").Value = C_ModalitaPagamento
                    .Fields("DataScadenzaPagamento").Value = C_DataScadenzaPagamento
                    .Fields("ImportoPagamento").Value = C_ImportoPagamento
                    .Fields("IBAN").Value = C_IBAN
                    Dim giorni As Integer
                    ' Days from the invoice date to the due date: 1 March to 31 March gives 30.
                    ' Zero or negative results are shown as "0".
                    giorni = DateDiff(DateInterval.Day, C_Data, C_DataScadenzaPagamento)
                    If giorni > 0 Then
                        GG.Text = giorni
                        GG1.Text = giorni
                    Else
                        GG.Text = "0"
                        GG1.Text = "0"
                    End If
                    .Fields("DataTransazione").Value = C_Data
                    .Fields("DataReport").Value = C_Data
                    .Fields("NumeroTransazione").Value = 0
                    .Fields("IdSede").Value = 0
                    .Fields("IdContatto").Value = C_Contatto
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("IdProgettoRendiconto").Value = 0
                    .Fields("IdProgetto").Value = 0
                    .Fields("IdConto").Value = 0
                    .Fields("IdContoIva").Value = 0
                    .Fields("IdTraiva").Value = 0


                    Nomesocietà.Text = C_NomeSocietà
                    Intestatario.Text = C_NomeSocietà

                    ' From here to the end of the rows, errors are skipped. The summary pass and
                    ' the VAT adjustment below reach errore again.
                    On Error Resume Next
                    ' Payment terms come from the contact's record, and their description is shown
                    ' in both DataPagamto and ConPag.
                    If Not IsNt(C_Contatto) Then

                        C_Pagamento = CaricaValore("Contatti", "IDPagamento", "Idcontatto", C_Contatto)

                    End If
                    If Not IsNt(C_Pagamento) Then

                        DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)

                    End If

                    ConPag.Text = DataPagamto.Text
                    ' The site is fixed at id 1 for the city lookup.
                    C_SedeAn = 1
                    DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAn)
                    Indirizzo.Text = C_Indirizzo
                    DataCombo1.Text = C_Città
                    DataCombo2.Text = CaricaValore("stati", "Descstato", "idstato", C_StatoAn)
                    statooprovincia.Text = C_StatoOProvincia
                    Cap.Text = C_CAP
                    p_iva.Text = C_Codice
                    Codice_fiscale.Text = C_CodiceFiscale
                    If Not IsNt(C_IBAN) Then
                        IBAN.Text = C_IBAN
                        ' Bank fields are split from the IBAN only when Cin is still empty, so
                        ' coordinates already on the form are kept. They are characters 3–5, 6–10
                        ' and 11–15, and the account is everything from character 16.
                        If IsNt(Cin.Text) Then

                            Cin.Text = Mid(C_IBAN, 3, 3)
                            Abi.Text = Mid(C_IBAN, 6, 5)
                            Cab.Text = Mid(C_IBAN, 11, 5)

                            C_Corrente.Text = Strings.Right(C_IBAN, Len(C_IBAN) - 15)
                        End If
                    End If
                    On Error Resume Next
                    ' The withholding and fund values are written only on row 1. The RitCassa box
                    ' shows ImportoCassa, not C_RitCassa.
                    .Fields("RitFisc").Value = C_RitFisc
                    RitFisc.Text = FormatNumber(C_RitFisc, 2)
                    .Fields("AlRitFisc").Value = C_AliqRF
                    .Fields("CausaleRF").Value = C_CausRF
                    .Fields("TipoCassa").Value = C_TipoCassa
                    .Fields("AlCassa").Value = C_AlCassa
                    .Fields("ImportoCassa").Value = C_ImportoCassa
                    .Fields("ImponibileCassa").Value = C_ImponibileCassa
                    .Fields("AliquotaIVACassa").Value = C_AliquotaIVACassa
                    .Fields("RitCassa").Value = C_RitCassa
                    RitCassa.Text = FormatNumber(C_ImportoCassa, 2)
                    .Fields("IdContoRF").Value = C_ContoIrpef
                    .Fields("IdContoCassa").Value = C_ContoCassa
                Else
                    .Fields("Numero").Value = C_Numero
                    .Fields("NumeroLinea").Value = C_NumeroLinea(i)
                    .Fields("Descrizione").Value = C_Descrizione(i)
                    .Fields("Quantita").Value = C_Quantita(i)
                    ' For rows after the first, missing amounts and rates become 0, so the
                    ' QuotaIVA product below always works on numbers.
                    If IsDBNull(C_PrezzoUnitario(i)) Then
                        C_PrezzoUnitario(i) = 0
                    End If
                    .Fields("PrezzoUnitario").Value = C_PrezzoUnitario(i)
                    If IsDBNull(C_PrezzoTotale(i)) Then
                        C_PrezzoTotale(i) = 0
                    End If
                    .Fields("PrezzoTotale").Value = C_PrezzoTotale(i)
                    If IsDBNull(C_AliquotaIVA(i)) Then
                        C_AliquotaIVA(i) = 0
                    End If

                    .Fields("AliquotaIVA").Value = C_AliquotaIVA(i)
                    .Fields("QuotaIVA").Value = C_PrezzoTotale(i) * C_AliquotaIVA(i) / 100

                    ' ImpRF is written only when the line has a value; otherwise the column keeps
                    ' its default.
                    If Not IsDBNull(C_ImpRF(i)) Then
                        .Fields("ImpRF").Value = C_ImpRF(i)

                    End If

                    .Fields("DataTransazione").Value = C_Data
                    .Fields("NumeroTransazione").Value = 0
                    .Fields("IdSede").Value = 0
                    .Fields("IdContatto").Value = 0
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("IdProgettoRendiconto").Value = 0
                    .Fields("IdProgetto").Value = 0
                    .Fields("IdConto").Value = 0
                    .Fields("IdContoIva").Value = 0
                    .Fields("IdTraiva").Value = 0
                End If

                .Update()

            Next
            .Close()


        End With


        On Error GoTo errore
        With rrcd1
            ' The second pass walks the rows in Id order and writes the i-th VAT summary (rate,
            ' taxable amount, tax, chargeability, legal reference) onto the i-th row. It needs at
            ' least FI rows: moving past the last row makes the field writes fail and jump to
            ' errore.
            sql = "SELECT * FROM  FE_Temp" & NomePc & " ORDER BY ID"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            For i = 1 To FI
                If i <= FI Then

                    .Fields("AliquotaIVAT").Value = C_AliquotaIVAP(i)
                    .Fields("ImponibileImporto").Value = C_ImponibileImporto(i)
                    .Fields("Imposta").Value = C_Imposta(i)
                    .Fields("EsigibilitaIVA").Value = C_EsigibilitaIVA(i)
                    .Fields("RiferimentoNormativo").Value = C_RiferimentoNormativo(i)


                End If

                .Update()
                .MoveNext()

            Next

            .Close()

        End With

        Dim SW As Decimal

        ' Removes empty rows after the first. Row 1 holds the header and is always kept.
        sql = "DELETE FROM  FE_Temp" & NomePc

        sql = sql & vbCrLf & "     WHERE Id > 1 and Descrizione Is NULL"

        cn.Execute(sql)
        ' A T-SQL IF: when row 1 has no description, it takes the largest non-null description
        ' among rows whose total plus VAT is not zero.
        sql = "IF (SELECT  Descrizione FROM FE_Temp" & NomePc & " where id = 1)"
        sql = sql & vbCrLf & "      Is NULL UPDATE FE_Temp" & NomePc & " SET Descrizione ="
        sql = sql & vbCrLf & "      (SELECT  MAX(Descrizione) FROM FE_Temp" & NomePc & " where Not Descrizione Is null AND NOT (PrezzoTotale+QuotaIVA) =0)  where id = 1"
        cn.Execute(sql)


        ' For each rate above 0, the sum of the line QuotaIVA values is compared with the Imposta
        ' of the summary row whose AliquotaIVAT matches. Only rates where the two differ are
        ' returned. The scalar subquery expects one summary row per rate.
        sql = " SELECT  AliquotaIVA, SUM(QuotaIVA) AS QuotaIva,"
        sql = sql & vbCrLf & "          (SELECT        Imposta"
        sql = sql & vbCrLf & "            FROM            FE_Temp" & NomePc & " AS F1"
        sql = sql & vbCrLf & "            WHERE        (AliquotaIVAT = F.AliquotaIVA)) AS QuotaIvaT"
        sql = sql & vbCrLf & " FROM            FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & " GROUP BY AliquotaIVA"
        sql = sql & vbCrLf & " HAVING        (AliquotaIVA > 0) AND (NOT"
        sql = sql & vbCrLf & "          ((SELECT        Imposta"
        sql = sql & vbCrLf & "              FROM            FE_Temp" & NomePc & " AS F1"
        sql = sql & vbCrLf & "              WHERE        (AliquotaIVAT = F.AliquotaIVA)) = SUM(QuotaIVA)))"


        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                sql = " SELECT AliquotaIVA, QuotaIVA FROM   FE_Temp" & NomePc
                Stringa = rrcd0.Fields("AliquotaIVA").Value
                ' The decimal comma is turned into a dot so the rate is a valid SQL numeric
                ' literal.
                Stringa = Replace(Stringa, ",", ".")
                sql = sql & vbCrLf & " WHERE   AliquotaIVA =" & Stringa
                sql = sql & vbCrLf & " Order BY QuotaIva Desc"
                ' SW is the rounding gap. For example, two lines of 33.33 at 22 give 7.3326 each,
                ' a sum of 14.6652, against a summary tax of 14.67, so SW is 0.0048.
                SW = rrcd0.Fields("QuotaIVAT").Value - rrcd0.Fields("QuotaIVA").Value
                ' Rows are sorted by QuotaIva descending, so only the first, largest row absorbs
                ' the gap. In the example it becomes 7.3374.
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.Fields("QuotaIVA").Value = rrcd1.Fields("QuotaIVA").Value + SW
                rrcd1.Update()
                rrcd1.Close()
                .MoveNext()
            Loop
            .Close()
        End With

        RidimensionaDettaglio()

        Exit Sub

errore:
        ' On any error that reaches here, Close_rrcd and then RiletturaXML are called instead of
        ' RidimensionaDettaglio.
        Close_rrcd()

        RiletturaXML()

    End Sub

    '' per trovare il nodo della fattura elettronica breve
    Private Sub PulisciTestoXML()
        ' Filters every non-null Testo row character by character, keeping only characters that
        ' appear in the allowed list, then passes the result to SpezzaTestoXML.
        On Error GoTo errore

        With rrcd1
            .Open("SELECT * FROM FatturaEl_" & NomePc & " WHERE Not Testo is NULL", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' The check uses LCase, so uppercase letters pass too. Line breaks, tabs and any
            ' character not listed, including the apostrophe, are dropped.
            Stringa = "1234567890ìabcdefghijklmnopqrstuvwxyz<>,  .;:-_ùàòç°§+*[]èé^?=)(/&%$£!|\@" & Chr(34)

            Do While Not .EOF

                Dim ListaLettere As String
                ListaLettere = .Fields("testo").Value
                Dim ListaLetterePulita As String = ""
                Dim Lettera As String
                Dim PosLettera As Integer
                For i = 1 To Len(ListaLettere)
                    Lettera = Mid$(ListaLettere, i, 1)
                    PosLettera = InStr(1, Stringa, LCase(Lettera))
                    If PosLettera <> 0 Then
                        ListaLetterePulita = ListaLetterePulita & Lettera
                    End If
                Next
                ' Each row is rebuilt from the kept characters in their original order and written
                ' back in place.
                .Fields("testo").Value = ListaLetterePulita

                .Update()

                .MoveNext()
            Loop

            .Close()
        End With

        ' Splitting runs after cleaning. With line breaks gone, tags that were separated only by
        ' them now meet as "><".
        SpezzaTestoXML()

        Exit Sub

errore:

        ' Resume Next continues with the statement after the failing one, so one bad row does not
        ' stop the loop.
        MsgBox(Err.Description)
        Resume Next


    End Sub

    ''' <summary>
    ''' Cuts a single text record into one record per tag boundary, in the order the tags appear in
    ''' the text.
    ''' </summary>
    Private Sub SpezzaTestoXML()
        On Error GoTo errore
        Dim ListaLettere As String
        Dim ListaLetterePulita As String
        Dim Lettera As String

        With rrcd1
            .Open("SELECT * FROM FatturaEl_" & NomePc & " WHERE Not Testo is NULL", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' Acts only when exactly one non-null text row exists, i.e. the text is still in one
            ' piece. An already split table is left as it is.
            If rrcd1.RecordCount <> 1 Then
                .Close()
                Exit Sub
            End If
            Do While Not .EOF

                ListaLettere = .Fields("testo").Value
                ListaLetterePulita = ""
                For i = 1 To Len(ListaLettere)
                    Lettera = Mid$(ListaLettere, i, 1)
                    ListaLetterePulita = ListaLetterePulita & Lettera


                    ' A cut happens only where ">" is directly followed by "<": InStr from i finds
                    ' the next "<", which is at i+1 only when the two are adjacent. For example,
                    ' "<a><b>x</b>" gives "<a>" and "<b>x</b>".
                    If Lettera = ">" Then
                        Dim PosLettera As Integer
                        PosLettera = InStr(i, ListaLettere, "<")
                        If PosLettera = i + 1 Then

                            ' The finished piece is saved in the current record, and AddNew opens
                            ' an empty record for the next piece.
                            .Fields("testo").Value = ListaLetterePulita
                            .Update()
                            ListaLetterePulita = ""
                            .AddNew()
                        End If

                    End If

                Next

                ' The tail after the last cut goes into the last record created.
                .Fields("testo").Value = ListaLetterePulita

                .Update()

                .MoveNext()
            Loop

            .Close()
        End With
        Exit Sub

errore:

        MsgBox(Err.Description)
        Resume Next

    End Sub

End Class
