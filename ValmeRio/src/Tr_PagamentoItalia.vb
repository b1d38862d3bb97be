' Builds a CBI payment request XML (the CBIPaymentRequest root with a SEPA GrpHdr and PmtInf) by
' handing each tag to AggiungiTesto, one call per piece, through the shared Stringa variable.
' XMLSepaTesta writes the XML declaration, the group header and the debtor side of the payment
' block; it reads company data from datiazienda and account data from the current rrcdPag row. It
' leaves PmtInf and CBIPaymentRequest open, so the transaction blocks written afterwards nest
' inside them. For the current rrcdPag row, RigaCreditoreSepa or RigaInvioFdiSepa then writes one
' CdtTrfTxInf block, and RigaCreditoreSepa calls CVS_XML for customs lines on foreign payments of
' 15000 or more. The routines share the connection cn, the recordsets rrcd0, rrcd20 and rrcd30,
' and the strings sql, Stringa and C_val, so each must close what it opens before the next one
' reuses it.
Imports ADODB

Module Tr_PagamentoItalia

    ''' <summary>
    ''' Scratch string shared by every routine in the module; each value is built here just before
    ''' it is written, so no routine may rely on what an earlier one left in it.
    ''' </summary>
    Dim C_val As String
    ''' <summary>
    ''' Writes everything from the XML declaration down to ChrgBr of the payment block.
    ''' NrDisposizioni and TotaleDistinta are written as given, StringaDistinta is the file name the
    ''' MsgId is derived from, and Identificativo and CBI become the initiating party's Othr Id and
    ''' Issr.
    ''' </summary>
    Sub XMLSepaTesta(ByVal NrDisposizioni As Integer, ByVal TotaleDistinta As Decimal, ByVal StringaDistinta As String, ByVal Identificativo As String, ByVal CBI As String)

        C_val = ""

     ' On any error the description is shown and Resume Next continues with the statement after
     ' the failing one, so the document keeps being written and a field whose read failed is
     ' simply skipped.
     On Error GoTo L0

        ' Only the record the recordset is positioned on after Open is read; every company field
        ' below (Nome, Via, Cap, Città, Provincia, idStato, BIC) comes from that single row.
        sql = "select * from datiazienda"
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Stringa = "<?xml version=""1.0"" encoding=""utf-8""?>"
        AggiungiTesto(Stringa)
        ' The root start tag is split over two AggiungiTesto calls, with the namespace attribute
        ' in the second, and the element is not closed here.
        Stringa = "<CBIPaymentRequest"
        AggiungiTesto(Stringa)
        Stringa = "xmlns=""urn:CBI:xsd:CBIPaymentRequest.00.04.01"">"
        AggiungiTesto(Stringa)

        'eliminare sepa.XML potrebbe essere anche SepaDirectDebitCore00402001001.XML
        C_val = Replace(StringaDistinta, "SEPA", "S")
        ' Together with the Replace just before it, this turns the file name into the MsgId:
        ' "SEPA0001.XML" becomes "S0001.XML" and then "S0001". Both replacements are
        ' case-sensitive, so a lowercase ".xml" or "sepa" would stay in the id.
        C_val = Replace(C_val, ".XML", "")

        Stringa = Space(5) & "<GrpHdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<MsgId>" & C_val & "</MsgId>"
        AggiungiTesto(Stringa)

        ' Creation time is the local clock in ISO form without an offset; the invariant culture
        ' keeps the separators fixed whatever the machine's regional settings.
        C_val = Now.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        Stringa = Space(15) & "<CreDtTm>" & C_val & "</CreDtTm>"
        AggiungiTesto(Stringa)

        ' The transaction count is taken from the caller and not checked against the number of
        ' CdtTrfTxInf blocks written later.
        Stringa = Space(15) & "<NbOfTxs>" & NrDisposizioni & "</NbOfTxs>"
        AggiungiTesto(Stringa)

        'TOTALE CDC
        C_val = Replace(TotaleDistinta, ",", ".")
        ' The Decimal was turned into text with the current culture, so an Italian "1234,5" is
        ' written as "1234.5". The digits are neither padded nor rounded here, so the scale of the
        ' Decimal passed in decides how many decimals appear.
        Stringa = Space(15) & "<CtrlSum>" & C_val & "</CtrlSum>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<InitgPty>"
        AggiungiTesto(Stringa)
        'nome mittente
        C_val = rrcd20!Nome
        ' The initiating party name is the raw Nome field, while the Dbtr name further down is the
        ' same field trimmed.
        Stringa = Space(20) & "<Nm>" & C_val & "</Nm>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(25) & "<OrgId>"
        AggiungiTesto(Stringa)

        Stringa = Space(30) & "<Othr>"
        AggiungiTesto(Stringa)
        ' Identificativo and CBI are written unchanged; an empty argument yields an empty element.
        Stringa = Space(35) & "<Id>" & Identificativo & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(35) & "<Issr>" & CBI & "</Issr>"
        AggiungiTesto(Stringa)
        Stringa = Space(30) & "</Othr>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "</OrgId>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</InitgPty>"
        AggiungiTesto(Stringa)

        Stringa = Space(5) & "</GrpHdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(5) & "<PmtInf>" ' PAYMENT INFORMATION 
        AggiungiTesto(Stringa)

        ' The PmtInfId is "UNIC-ID-", then Id_Distinta passed through FormatIntZero with width 6
        ' and fill "0", then "-", then a 14-digit stamp made of the year followed by two-digit
        ' month, day, hour, minute and second. For Id_Distinta 42 this gives "UNIC-ID-000042-"
        ' plus the stamp.
        Dim C_RefNr As String = "UNIC-ID-"
        Dim Altro As String

        Altro = FormatIntZero(Id_Distinta, 6, "0")
        C_RefNr = C_RefNr & Altro & "-"

        ' Year(Today) is a number implicitly turned into the four-character start of the stamp;
        ' each following part is appended as text, not added.
        Altro = Year(Today)
        Altro = Altro & FormatIntZero(Month(Today), 2, "0")
        Altro = Altro & FormatIntZero(Day(Today), 2, "0")
        Altro = Altro & FormatIntZero(Hour(Now), 2, "0")
        Altro = Altro & FormatIntZero(Minute(Now), 2, "0")
        Altro = Altro & FormatIntZero(Second(Now), 2, "0")
        C_RefNr = C_RefNr & Altro

        C_RefNr = Trim(C_RefNr)
        ' The generated id is also kept in the shared PGRefNr, so it is the same value that
        ' appears in the XML.
        PGRefNr = C_RefNr
        Stringa = Space(10) & "<PmtInfId>" & C_RefNr & "</PmtInfId>"
        AggiungiTesto(Stringa)

        ' Method, batch booking, priority and service level are fixed values: credit transfer
        ' (TRA), no batch booking, normal priority, SEPA service level.
        Stringa = Space(10) & "<PmtMtd>TRA</PmtMtd>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<BtchBookg>false</BtchBookg>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<InstrPrty>NORM</InstrPrty>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<SvcLvl>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Cd>SEPA</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</SvcLvl>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "</PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<LclInstrm> "
        AggiungiTesto(Stringa)

        ' The requested execution date comes from DataPresentazione of the current rrcdPag row, so
        ' rrcdPag must already be open and positioned. A null date makes CDate fail, the handler
        ' shows the message, and the Dt line is not written.
        Stringa = Space(15) & "<ReqdExctnDt>"
        AggiungiTesto(Stringa)
        'quì prima era la data del febraio  insert a rrcd0!DataPresentazione  prima di fare una insert controlla dbnull    errore 2019
        Stringa = Space(20) & "<Dt>" & CDate(rrcdPag!DataPresentazione).ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture) & "</Dt>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</ReqdExctnDt>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "</LclInstrm> "
        AggiungiTesto(Stringa)

        ' The Dbtr block describes the company itself, using the same datiazienda row as the
        ' initiating party.
        Stringa = Space(10) & "<Dbtr>"
        AggiungiTesto(Stringa)

        'SRL
        C_val = rrcd20!Nome
        C_val = Trim(C_val)
        Stringa = Space(15) & "<Nm>" & C_val & "</Nm>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<AdrTp>ADDR</AdrTp>"
        AggiungiTesto(Stringa)

        ' Each address part is optional: when IsNt reports the field as empty, its tag is left out
        ' entirely rather than written empty.
        If Not IsNt(rrcd20!Via) Then
            C_val = rrcd20!Via
            C_val = Trim(C_val)
            Stringa = Space(20) & "<StrtNm>" & C_val & "</StrtNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcd20!Cap) Then
            C_val = rrcd20!Cap
            C_val = Trim(C_val)
            Stringa = Space(20) & "<PstCd>" & C_val & "</PstCd>"
            AggiungiTesto(Stringa)
        End If

        'Città
        If Not IsNt(rrcd20!Città) Then
            C_val = rrcd20!Città
            C_val = Trim(C_val)
            Stringa = Space(20) & "<TwnNm>" & C_val & "</TwnNm>"
            AggiungiTesto(Stringa)
        End If

        'Provincia

        If Not IsNt(rrcd20!Provincia) Then
            C_val = rrcd20!Provincia
            C_val = Trim(C_val)
            Stringa = Space(20) & "<CtrySubDvsn>" & C_val & "</CtrySubDvsn>"
            AggiungiTesto(Stringa)
        End If

        'Stato semplice ITALIA IT AUSTRIA AU ecc....
        Dim IsoStato As String
        Dim IdStato As Double

        ' The company's state id selects the country code. ISOIban from Stati is tried first and
        ' cut to its first two characters; only when that lookup gives nothing is IdNazionaleStato
        ' used instead.
        IdStato = rrcd20!idStato

        Dim GGStato As String
        GGStato = CaricaValore("Stati", "ISOIban", "idStato", IdStato)
        IsoStato = GGStato
        If Not IsNt(IsoStato) Then

            IsoStato = Left(IsoStato, 2)
            Stringa = Space(20) & "<Ctry>" & IsoStato & "</Ctry>"
            AggiungiTesto(Stringa)

        Else

            'prendo la descrizione dello stato dalla banca e vedo se esiste l'iso
            'Stato nazionale naturalmente legato alla lingua
            ' dovrebbe obbligatorio per format SEPA di tipo CCLLDDDDD
            ' dove CC codice ISO, LL lingua, DDDDD libero

            GGStato = CaricaValore("Stati", "IdNazionaleStato", "idStato", IdStato)
            ' The fallback value is also cut to two characters, so a code built as country,
            ' language and free part keeps only the country.
            IsoStato = GGStato
            If Not IsNt(IsoStato) Then
                IsoStato = Left(IsoStato, 2)
                Stringa = Space(20) & "<Ctry>" & IsoStato & "</Ctry>"
                AggiungiTesto(Stringa)
            End If
        End If

        Stringa = Space(15) & "</PstlAdr>"
        AggiungiTesto(Stringa)

        ' CtryOfRes is written even when no Ctry was, and it carries whatever IsoStato held after
        ' the last lookup.
        Stringa = Space(15) & "<CtryOfRes>" & IsoStato & "</CtryOfRes>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "</Dbtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<DbtrAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Id>"
        AggiungiTesto(Stringa)

        ' The debtor IBAN and ABI come from the payment row rrcdPag, not from the company row, so
        ' the account can differ from one distinta to another.
        C_val = rrcdPag!MIOIBAN
        C_val = Trim(C_val)
        Stringa = Space(20) & "<IBAN>" & C_val & "</IBAN>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Id>"
        AggiungiTesto(Stringa)

        ' Only when ContoAnticipi equals 1 does the account get a Tp block with code LOAN; any
        ' other value writes no account type.
        If rrcdPag!ContoAnticipi = 1 Then
            Stringa = Space(15) & "<Tp>"
            AggiungiTesto(Stringa)

            Stringa = Space(20) & "<Cd>LOAN</Cd>"
            AggiungiTesto(Stringa)

            Stringa = Space(15) & "</Tp>"
            AggiungiTesto(Stringa)
        End If
        Stringa = Space(10) & "</DbtrAcct>"
        AggiungiTesto(Stringa)


        Stringa = Space(10) & "<DbtrAgt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<FinInstnId>"
        AggiungiTesto(Stringa)

        ' The BIC is optional and comes from the company row, while ClrSysMmbId with the ABI from
        ' the payment row is always written.
        If Not IsNt(rrcd20!BIC) Then
            C_val = rrcd20!BIC
            C_val = Trim(C_val)
            Stringa = Space(20) & "<BICFI>" & C_val & "</BICFI>"
            AggiungiTesto(Stringa)
        End If

        Stringa = Space(20) & "<ClrSysMmbId>"
        AggiungiTesto(Stringa)


        C_val = rrcdPag!MIOABI
        C_val = Trim(C_val)
        Stringa = Space(25) & "<MmbId>" & Trim(C_val) & "</MmbId>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</ClrSysMmbId>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</FinInstnId>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "</DbtrAgt>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "<ChrgBr>SLEV</ChrgBr>"
        AggiungiTesto(Stringa)
        ' rrcd20 must be closed before returning, because CVS_XML opens the same shared recordset
        ' again later.
        rrcd20.Close()
        Exit Sub
L0:
        ' The error description is shown, and execution returns to the statement after the one
        ' that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    '
    '        tipologia campo    MnemnicaCampo                                    descrizione                                        obbligatorio (si/pto/si) per SDD     Ammissibilità cifre e lettere
    '            PmtInfId    Identificativo del Payment Information Block    si    cifraRifTransaz    FRC
    '            PmtMtd    Identificativo della modalità di pagamento            TRA/CHK    si    maxLett35Text    TRA    (a)
    '            PmtTpInf    Blocco informazioni QC tipo di pagamento
    '                InstrPrty    Priorità istruzione QC                             NORM/HIGH    si    maxLett35Text    NORM o SDVA    (b)
    '            SvcLvl    livello del servizio QC                             (c)    si
    '                    Cd        codice                                             SEPA    si/pto    maxLett35Text    SEPA    (d)
    '            LclInstrm    Blocco informazioni livello locale
    '                Cd    Codice strumento (banca ABI)                    (m)(o)(e)        maxLett35Text        CORE/COR1/B2B/
    '            ReqdExctnDt    Data di regolamento QC                             ISODate    si    condizionato    ISODate
    '            Cdtr    Blocco identificativo del creditore (debitore)
    '                Nm    denominazione debitore                             maxLett70Text    si    maxLett105Text    denom legale
    '                PstlAdr    Postal Address
    '                        AdrTp    Tipo di indirizzo                         QPSA                    maxLett10Text    ADDR
    '                    StrtNm    Qpsa Via, non QP indirizzo                     maxLett70Text                maxLett70Text
    '                    PstCd    QPSA CAP                                     maxLett16Text                maxLett16Text
    '                    TwnNm    Comune                                     maxLett35Text                maxLett35Text
    '                    CtryOfRes    Paese di residenza (non QP ma del debitore)                                        
    '            DbtrAcct                                                     
    '                Id    Identificativo Conto (Blocco con tag successivo)                                        
    '                IBAN    Identificativo conto IBAN                                alfanum35    si    alfanum34    codice IBAN
    '                Tp    Tipo di conto                                         QC              
    '                Cd    Codice univoco tipo di conto                                LOAN
    '            DbtrAgt
    '                FinInstnId Blocco identificativoRAP
    '            BIC Identificativo BIC                        faccoltativo                            Obbligatorio   / facoltativo   alfanum8/11    
    '            MmbId Codice banca (ABI)                                         
    '            ChrgBr
    '            SLEV è l'istruzione relativa alla gestione delle spese

    Sub RigaCreditoreSepa(ByVal NumeroPr)
        'NumerotransazioneSepa
        Dim ImportoP As Decimal
        ' RigaCreditoreSepa writes one complete CdtTrfTxInf block for the current rrcdPag row;
        ' NumeroPr becomes the InstrId exactly as passed.
        Dim NTransazione As String = ""
     
        ' Errors are handled as in XMLSepaTesta: message box, then continue, so a failing field is
        ' dropped and the block is still closed.
        On Error GoTo L0

        Stringa = Space(10) & "<CdtTrfTxInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtId>"
        AggiungiTesto(Stringa)

        'RIF_TRANSAZIONE
        Stringa = Space(20) & "<InstrId>" & NumeroPr & "</InstrId>"
        AggiungiTesto(Stringa)

        '    aggiungo Giorno Mese Anno presentazione e numero fattura
        NTransazione = ""
        ' The EndToEndId is built from idFornitore through FormatIntZero with width 10, then the
        ' presentation year in 4 places, then month and day in 2 places each, then the transaction
        ' number with width 10 (or "9999999999" when it is null), then Id_SedeGlobale with width
        ' 3. RSet pads with spaces, so March 9 gives " 3" and " 9" with leading blanks.
        NTransazione = FormatIntZero(rrcdPag!idFornitore, 10, "0")
        NTransazione = NTransazione & RSet(Year(rrcdPag!DataPresentazione), 4)
        NTransazione = NTransazione & RSet(Month(rrcdPag!DataPresentazione), 2)
        NTransazione = NTransazione & RSet(Day(rrcdPag!DataPresentazione), 2)
        If IsNt(rrcdPag!NumeroTransazione) Then
            NTransazione = NTransazione & "9999999999"
        Else
            NTransazione = NTransazione & FormatIntZero(rrcdPag!NumeroTransazione, 10, "0")
        End If
        NTransazione = NTransazione & FormatIntZero(Id_SedeGlobale, 3, "0")
        Stringa = Space(20) & "<EndToEndId>" & NTransazione & "</EndToEndId>"
        AggiungiTesto(Stringa)

        ' The UETR is the UUIC field of the row, concatenated without any formatting.
        Stringa = Space(20) & "<UETR>" & rrcdPag!UUIC & "</UETR>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PmtId>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtTpInf>"
        AggiungiTesto(Stringa)

        ' Category purpose is always SUPP for these supplier payments.
        Stringa = Space(20) & "<CtgyPurp>" ' codice proprietà della fattura seconde le specifiche SDD
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<Cd>SUPP</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</CtgyPurp>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Amt>"
        AggiungiTesto(Stringa)

        'NON PUO CONTENERE VALUTE DELLE FDI IN CASO DOVESSE CONTENERLE COMUQUE NON ESISTEREBBERO NELLA SEPA
        Dim ValutaP As String
        Dim C_Valuta As String
        Dim ImportoX As String

        ' The Ccy attribute is the first three letters of the currency's Descrizione in upper
        ' case, so a Descrizione of "Euro" gives "EUR".
        C_Valuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!idvaluta)
        ValutaP = Left(C_Valuta, 3)
        ValutaP = UCase(ValutaP)

        ImportoX = ""
        ' The amount sent is the payment net of the withholding when one is recorded, rounded to
        ' two places with Math.Round's default to-even rule. For example, 1250.50 minus 250.125 is
        ' 1000.375, which rounds to 1000.38; the culture's comma is then replaced by a dot.
        ImportoP = rrcdPag!ImportoPagamento


        If Not IsNt(rrcdPag!ImportoRitenuta) Then
            ImportoP = ImportoP - rrcdPag!ImportoRitenuta
        End If
        ImportoP = Math.Round(ImportoP, 2)
        ImportoX = ImportoX & ImportoP
        ImportoX = Replace(ImportoX, ",", ".")

        Stringa = Space(20) & "<InstdAmt Ccy=" & Chr(34) & ValutaP & Chr(34) & ">" & ImportoX & "</InstdAmt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Amt>"
        AggiungiTesto(Stringa)

        ' The creditor agent uses SWIFT when it is present, otherwise the ABI field goes into
        ' BICFI; when neither is present, no CdtrAgt block is written.
        If Not IsNt(rrcdPag!SWIFT) Then

            Stringa = Space(15) & "<CdtrAgt>"
            AggiungiTesto(Stringa)
            Stringa = Space(25) & "<FinInstnId>"
            AggiungiTesto(Stringa)

            Stringa = Space(30) & "<BICFI>" & Trim(rrcdPag!SWIFT) & "</BICFI>"
            AggiungiTesto(Stringa)

            Stringa = Space(25) & "</FinInstnId>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</CdtrAgt>"
            AggiungiTesto(Stringa)
        Else
            If Not IsNt(rrcdPag!ABI) Then
                Stringa = Space(15) & "<CdtrAgt>"
                AggiungiTesto(Stringa)

                Stringa = Space(25) & "<FinInstnId>"
                AggiungiTesto(Stringa)

                Stringa = Space(30) & "<BICFI>" & Trim(rrcdPag!ABI) & "</BICFI>"
                AggiungiTesto(Stringa)

                Stringa = Space(25) & "</FinInstnId>"
                AggiungiTesto(Stringa)
                Stringa = Space(15) & "</CdtrAgt>"
                AggiungiTesto(Stringa)
            End If
        End If
        Stringa = Space(15) & "<Cdtr>"
        AggiungiTesto(Stringa)

        ' Concatenating with "" turns a DBNull Intestatario into an empty string, and
        ' SecurityElement.Escape replaces XML-reserved characters such as & and < in the name.
        Stringa = Space(20) & "<Nm>" & System.Security.SecurityElement.Escape(rrcdPag!Intestatario & "") & "</Nm>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<AdrTp>ADDR</AdrTp>"
        AggiungiTesto(Stringa)

        If Not IsNt(rrcdPag!Indirizzo) Then
            Stringa = Space(30) & "<StrtNm>" & Trim(rrcdPag!Indirizzo) & "</StrtNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcdPag!CAP) Then
            Stringa = Space(30) & "<PstCd>" & Trim(rrcdPag!CAP) & "</PstCd>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcdPag!Città) Then
            Stringa = Space(30) & "<TwnNm>" & Trim(rrcdPag!Città) & "</TwnNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcdPag!StatoOProvincia) Then
            Stringa = Space(30) & "<CtrySubDvsn>" & rrcdPag!StatoOProvincia & "</CtrySubDvsn>"
            AggiungiTesto(Stringa)
        End If

        ' The creditor country is looked up through the supplier's contact record; Val of the id
        ' with "" appended yields 0 for a null id. When the query returns no row the default "IT"
        ' is kept, and either way only the first two characters are written.
        sql = "SELECT  stati.ISOIban  From contatti INNER JOIN stati ON contatti.IdStato = stati.IdStato WHERE IdContatto =" & Val(rrcdPag!idFornitore & "")
        Dim Stato As String = "IT"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            Stato = rrcd0.Fields(0).Value
        End If
        rrcd0.Close()

        Stato = Left(Stato, 2)
        Stringa = Space(30) & "<Ctry>" & Stato & "</Ctry>"
        AggiungiTesto(Stringa)

        Stringa = Space(30) & "<CtryOfRes>" & Stato & "</CtryOfRes>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</PstlAdr>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Cdtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<CdtrAcct>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<ID>"
        AggiungiTesto(Stringa)
        Dim Ibn As String = ""
        ' The IBAN is written only when the row's state has UseIban = 1 in Stati and the trimmed
        ' IBAN is not empty; it is cut to 34 characters. Otherwise the ID element stays empty.
        If Not IsDBNull(rrcdPag!Iban) Then
            Ibn = Trim(rrcdPag!Iban)
        End If
        Dim IdStato As Double
        Dim IdOk As Boolean

        IdStato = rrcdPag!idStato
        IdOk = False
        sql = "Select UseIban from Stati where UseIban = 1 and  IdStato = " & IdStato
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            IdOk = True
        End If

        rrcd0.Close()

        If IdOk And Not IsNt(Ibn) Then
            ImportoX = ""
            ImportoX = Trim(rrcdPag!Iban)
            ImportoX = Left(ImportoX, 34)
            Stringa = Space(25) & "<IBAN>" & ImportoX & "</IBAN>"
            AggiungiTesto(Stringa)
        End If
        Stringa = Space(20) & "</ID>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</CdtrAcct>"
        AggiungiTesto(Stringa)

        ' Purpose code is SUPP here, whereas RigaInvioFdiSepa writes ACCT.
        Stringa = Space(15) & "<Purp>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<Cd>SUPP</Cd>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Purp>"
        AggiungiTesto(Stringa)

        ' Rows with idStato equal to 1 get no regulatory reporting block; every other state gets
        ' RgltryRptg with indicator DEBT.
        If rrcdPag!idStato = 1 Then
        Else
            Stringa = Space(15) & "<RgltryRptg>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<DbtCdtRptgInd>DEBT</DbtCdtRptgInd>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<Dtls>"
            AggiungiTesto(Stringa)

            ' The 15000 threshold is tested on the gross ImportoPagamento, not on the net amount
            ' written above. Below it only the INF code is written, and CVS_XML is not called.
            If rrcdPag!ImportoPagamento < 15000 Then
                Stringa = Space(25) & "<Cd>INF</Cd>"
                AggiungiTesto(Stringa)
            Else
                ' This looks for issued payments on the same supplier, project, site, distinta and
                ' original currency that carry a customs reason (CausCVS). When there is none, the
                ' EMI text is written.
                sql = "Select "
                sql = sql & vbCrLf & " DataDocCVS"
                sql = sql & vbCrLf & " From FornitoriEmettiPagamenti"
                sql = sql & vbCrLf & " WHERE "
                sql = sql & vbCrLf & " IdFornitore=" & Val(rrcdPag!idFornitore & "")
                'non certo giusto
                sql = sql & vbCrLf & " AND idprogettoRendiconto =" & Val(rrcdPag!idProgettoRendiconto & "")
                sql = sql & vbCrLf & " AND IdSedeCompetenza =" & Val(rrcdPag!idSedeCompetenza & "")
                sql = sql & vbCrLf & " AND NumeroDistinta=" & Val(rrcdPag!NumeroDistinta & "")
                sql = sql & vbCrLf & " AND IdValutaOr=" & Val(rrcdPag!idvalutaOr & "")
                sql = sql & vbCrLf & " AND Emetti=1"
                sql = sql & vbCrLf & " AND (Estero=1 or IdStato> 1)"
                sql = sql & vbCrLf & " AND NOT CausCVS is NULL"

                rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
                If rrcd30.EOF Then
                    Stringa = Space(25) & "<Cd> Emissione e regolamento di CVS : EMI </Cd>"
                    AggiungiTesto(Stringa)
                Else
                    rrcd30.Close()
                    ' Whenever the first query found a row, the same query is opened again, so in
                    ' practice this branch writes the REG text.
                    sql = "Select "
                    sql = sql & vbCrLf & " DataDocCVS"
                    sql = sql & vbCrLf & " From FornitoriEmettiPagamenti"
                    sql = sql & vbCrLf & " WHERE "
                    sql = sql & vbCrLf & " IdFornitore=" & Val(rrcdPag!idFornitore & "")
                    'non certo giusto
                    sql = sql & vbCrLf & " AND idprogettoRendiconto =" & Val(rrcdPag!idProgettoRendiconto & "")
                    sql = sql & vbCrLf & " AND IdSedeCompetenza =" & Val(rrcdPag!idSedeCompetenza & "")
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & Val(rrcdPag!NumeroDistinta & "")
                    sql = sql & vbCrLf & " AND IdValutaOr=" & Val(rrcdPag!idvalutaOr & "")
                    sql = sql & vbCrLf & " AND Emetti=1"
                    sql = sql & vbCrLf & " AND (Estero=1 or IdStato> 1)"
                    sql = sql & vbCrLf & " AND NOT CausCVS is NULL"

                    rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)
                    If Not rrcd30.EOF Then
                        Stringa = Space(25) & "<Cd> Regolamento di CVS : REG </Cd>"
                        AggiungiTesto(Stringa)
                    End If
                End If

                rrcd30.Close()
                ' The debt amount is shown in the original currency: three upper-case letters of
                ' its Descrizione, a space, then ImportoPagamentoVal rounded to two places. For
                ' example, "Euro" and 20000.456 give "EUR 20000.46", with any comma replaced by a
                ' dot.
                C_Valuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!idvalutaOR)
                C_val = C_Valuta
                C_val = Left(C_val, 3)
                C_val = UCase(C_val)
                C_val = C_val & Space(1)
                ImportoP = CDec(rrcdPag!ImportoPagamentoVal)

                ImportoP = Math.Round(ImportoP, 2)
                C_val = C_val & ImportoP

                C_val = Replace(C_val, ",", ".")
                Stringa = Space(25) & "<Amt> Importo Debito : " & C_val & "</Amt>"
                AggiungiTesto(Stringa)
                ' CVS_XML writes one set of Inf lines per matching customs row inside Dtls. It
                ' reuses rrcd20, which XMLSepaTesta closed, and it relies on the same rrcdPag
                ' position.
                CVS_XML()
            End If

            Stringa = Space(20) & "</Dtls>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</RgltryRptg>"
            AggiungiTesto(Stringa)
        End If

        Stringa = Space(15) & "<RmtInf>"
        AggiungiTesto(Stringa)

        ' The remittance text is chosen in order: invoice number with date when MaxNumFatt is set,
        ' otherwise the Note, otherwise only the invoice date. When none is set, the element is
        ' empty. Dates are concatenated in the current culture's format.
        C_val = "<Ustrd>"
        If Not IsNt(rrcdPag!MaxNumFatt) Then
            C_val = "<Ustrd>Pagamento fattura " & Trim(rrcdPag!MaxNumFatt) & " Data F." & rrcdPag!MaxDataFatt
        Else
            If Not IsNt(rrcdPag!Note) Then
                C_val = "<Ustrd>Pagamento fatture " & Trim(rrcdPag!Note)
            Else
                If Not IsNt(rrcdPag!MaxDataFatt) Then
                    C_val = "<Ustrd>Pagamento fattura del " & rrcdPag!MaxDataFatt
                End If
            End If
        End If

        ' The 130-character cut includes the 7 characters of "<Ustrd>", so at most 123 characters
        ' of text remain; the closing tag is added after the cut, so it is never truncated.
        Stringa = Left(C_val, 130)

        Stringa = Space(20) & Stringa & "</Ustrd>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</RmtInf>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "</CdtTrfTxInf>"
        AggiungiTesto(Stringa)

        'il codice secondʼeuro 107 due disposizione di regolamento
        'consiste in:
        'controvalore in moneta estera
        'della valuta regolata (obbligatorio)
        'controvalore in Euro per importi di ammontare inferiore a 15.000Euro (facoltativo)

        'Per importi uguali o superiori a 15.000 Euro, la matrice della valuta disponibile per l’utente nella tabella della compensazione
        'andrà inserita nel <Tx> blocco e dichiarazioni e la disposizione di regolamento riempita con il codice CDV> 15.000Euro.
        'Altrimenti, sarà compilato con il codice INF. Inoltre, il bonifico estero regolato in un Codice comune del tasso di cambio richiede
        'due disposizioni di regolamento nel pagamento (rif. Appendice A).

        'Ccy rappresenta l’identificativo del Codice Valuta e contiene il codice alfabetico di 3 lettere per identificare una
        'determinata valuta, come definito nello standard ISO 4217. La valuta deve essere espressa in lettere maiuscole (ad es.
        'EUR, USD, NOK, ...).

        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' RigaInvioFdiSepa writes one CdtTrfTxInf block for the current rrcdPag row, like
    ''' RigaCreditoreSepa, but with a shorter EndToEndId and a country taken directly from the row's
    ''' idStato. It also uses purpose ACCT, builds regulatory reporting without querying customs
    ''' data, and writes remittance text from Description or MaxNumFatt.
    ''' </summary>
    Sub RigaInvioFdiSepa(ByVal NumeroPr)
        Dim NTransazione As String = ""
        On Error GoTo L0
        '0      'di 10 caratteri
        'Ultimi 3 caratteri (locali privati) per save on cash
        'Progressivo di 4 o 7 cifre (è 5 nel nexi e quindi aggiungo ultime due cifre del anno della data presentazione ) 11

        'Data della transazione 
        'aaaa Anno della transazione  4 15
        'mmGiorno della transazione 2 19
        'gg Giorno della Attenzione per la visibilità della transazione su Save 
        'on Cash
        '(tranne dipendenti altri gestionali)2 21
        '24
        Stringa = Space(10) & "<CdtTrfTxInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtId>"
        AggiungiTesto(Stringa)

        'RIF_TRANSAZIONE
        Stringa = Space(20) & "<InstrId>" & NumeroPr & "</InstrId>"
        AggiungiTesto(Stringa)

        '    aggiungo Giorno Mese Anno presentazione e numero fattura
        NTransazione = ""
        NTransazione = FormatIntZero(rrcdPag!idProgettoRendiconto, 10, "0")
        ' The EndToEndId here starts from idSedeCompetenza through FormatIntZero with width 3,
        ' followed by the year in 4 places and the month and day right-aligned in 2 places with
        ' spaces. After that come a 7-wide transaction number (or "9999999" when null) and
        ' Id_SedeGlobale in 3 places, 21 characters in all.
        NTransazione = FormatIntZero(rrcdPag!idSedeCompetenza, 3, "0")
        NTransazione = NTransazione & RSet(Year(rrcdPag!DataPresentazione), 4)
        NTransazione = NTransazione & RSet(Month(rrcdPag!DataPresentazione), 2)
        NTransazione = NTransazione & RSet(Day(rrcdPag!DataPresentazione), 2)

        If IsNt(rrcdPag!NumeroTransazione) Then
            NTransazione = NTransazione & "9999999"
        Else
            NTransazione = NTransazione & FormatIntZero(rrcdPag!NumeroTransazione, 7, "0")
        End If
        NTransazione = NTransazione & FormatIntZero(Id_SedeGlobale, 3, "0")
        Stringa = Space(20) & "<EndToEndId>" & NTransazione & "</EndToEndId>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<UETR>" & rrcdPag!UUIC & "</UETR>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PmtId>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<CtgyPurp>" ' codice proprietà della fattura seconde le specifiche SDD
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<Cd>SUPP</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</CtgyPurp>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Amt>"
        AggiungiTesto(Stringa)

        'NON PUO CONTENERE VALUTE DELLE FDI IN CASO DOVESSE CONTENERLE COMUQUE NON ESISTEREBBERO NELLA SEPA
        Dim ValutaP As String
        Dim C_Valuta As String
        Dim ImportoP As Decimal
        Dim ImportoX As String

        ' Currency and net amount follow the same rules as in RigaCreditoreSepa: first three
        ' letters of Descrizione in upper case, payment minus any withholding, rounded to even at
        ' two places, with a dot as the decimal separator.
        C_Valuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!idvaluta)
        ValutaP = Left(C_Valuta, 3)
        ValutaP = UCase(ValutaP)

        ImportoX = ""
        ImportoP = rrcdPag!ImportoPagamento

        If Not IsNt(rrcdPag!ImportoRitenuta) Then
            ImportoP = ImportoP - rrcdPag!ImportoRitenuta
        End If

        ImportoP = Math.Round(ImportoP, 2)
        ImportoX = ImportoX & ImportoP
        ImportoX = Replace(ImportoX, ",", ".")

        Stringa = Space(20) & "<InstdAmt Ccy=" & Chr(34) & ValutaP & Chr(34) & ">" & ImportoX & "</InstdAmt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Amt>"
        AggiungiTesto(Stringa)

        ' SWIFT takes precedence over ABI for the creditor agent BICFI; with neither present, the
        ' block is omitted.
        If Not IsNt(rrcdPag!SWIFT) Then

            Stringa = Space(15) & "<CdtrAgt>"
            AggiungiTesto(Stringa)
            Stringa = Space(25) & "<FinInstnId>"
            AggiungiTesto(Stringa)

            Stringa = Space(30) & "<BICFI>" & Trim(rrcdPag!SWIFT) & "</BICFI>"
            AggiungiTesto(Stringa)

            Stringa = Space(25) & "</FinInstnId>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</CdtrAgt>"
            AggiungiTesto(Stringa)
        Else
            If Not IsNt(rrcdPag!ABI) Then

                Stringa = Space(15) & "<CdtrAgt>"
                AggiungiTesto(Stringa)

                Stringa = Space(25) & "<FinInstnId>"
                AggiungiTesto(Stringa)

                Stringa = Space(30) & "<BICFI>" & Trim(rrcdPag!ABI) & "</BICFI>"
                AggiungiTesto(Stringa)

                Stringa = Space(25) & "</FinInstnId>"
                AggiungiTesto(Stringa)
                Stringa = Space(15) & "</CdtrAgt>"
                AggiungiTesto(Stringa)
            End If

        End If
        Stringa = Space(15) & "<Cdtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Nm>" & System.Security.SecurityElement.Escape(rrcdPag!Intestatario & "") & "</Nm>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<AdrTp>ADDR</AdrTp>"
        AggiungiTesto(Stringa)

        If Not IsNt(rrcdPag!Indirizzo) Then
            Stringa = Space(30) & "<StrtNm>" & Trim(rrcdPag!Indirizzo) & "</StrtNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcdPag!cap) Then
            Stringa = Space(30) & "<PstCd>" & Trim(rrcdPag!cap) & "</PstCd>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcdPag!Città) Then
            Stringa = Space(30) & "<TwnNm>" & Trim(rrcdPag!Città) & "</TwnNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNt(rrcdPag!StatoOProvincia) Then
            Stringa = Space(30) & "<CtrySubDvsn>" & rrcdPag!StatoOProvincia & "</CtrySubDvsn>"
            AggiungiTesto(Stringa)
        End If

        ' The country comes straight from Stati through the row's own idStato rather than through
        ' the supplier contact, with "IT" kept when no row matches.
        sql = "SELECT  stati.ISOIban  From  stati  WHERE IdStato =" & Val(rrcdPag!idStato & "")
        Dim Stato As String = "IT"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            Stato = rrcd0.Fields(0).Value
        End If
        rrcd0.Close()

        Stato = Left(Stato, 2)
        Stringa = Space(30) & "<Ctry>" & Stato & "</Ctry>"
        AggiungiTesto(Stringa)

        Stringa = Space(30) & "<CtryOfRes>" & Stato & "</CtryOfRes>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Cdtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<CdtrAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<ID>"
        AggiungiTesto(Stringa)
        Dim Ibn As String = ""
        If Not IsDBNull(rrcdPag!Iban) Then
            Ibn = Trim(rrcdPag!Iban)
        End If
        Dim IdStato As Double
        Dim IdOk As Boolean

        IdStato = rrcdPag!idStato
        IdOk = False
        sql = "Select UseIban from Stati where UseIban = 1 and  IdStato = " & IdStato
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            IdOk = True
        End If

        rrcd0.Close()

        ' The IBAN rule is the same: written, cut to 34 characters, only for states flagged
        ' UseIban = 1 and a non-empty IBAN.
        If IdOk And Not IsNt(Ibn) Then
            ImportoX = ""
            ImportoX = Trim(rrcdPag!Iban)
            ImportoX = Left(ImportoX, 34)
            Stringa = Space(25) & "<IBAN>" & ImportoX & "</IBAN>"
            AggiungiTesto(Stringa)
        End If

        Stringa = Space(20) & "</ID>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</CdtrAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Purp>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<Cd>ACCT</Cd>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Purp>"
        AggiungiTesto(Stringa)

        If rrcdPag!idStato = 1 Then
        Else
            Stringa = Space(15) & "<RgltryRptg>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<DbtCdtRptgInd>DEBT</DbtCdtRptgInd>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<Dtls>"
            AggiungiTesto(Stringa)

            If rrcdPag!idStato = 1 Then
                ' qui va la parte di esportò per stati Extra Sepa
                ' se importi inferiore a 15.000 Euro :  <CD> INF .
                ' Se superiore o uguale  verifica la la cvs
                Stringa = Space(25) & "<Cd>CDV</Cd>"
                AggiungiTesto(Stringa)
            Else
                ' At 15000 or more, EMI is written together with the debt amount in the original
                ' currency, built as in RigaCreditoreSepa; no customs Inf lines are added in this
                ' routine.
                If rrcdPag!ImportoPagamento < 15000 Then
                    Stringa = Space(25) & "<Cd>INF</Cd>"
                    AggiungiTesto(Stringa)
                Else
                    Stringa = Space(25) & "<Cd>EMI</Cd>"
                    AggiungiTesto(Stringa)

                    C_Valuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!idvalutaOR)
                    C_val = C_Valuta
                    C_val = Left(C_val, 3)
                    C_val = UCase(C_val)
                    C_val = C_val & Space(1)
                    ImportoP = CDec(rrcdPag!ImportoPagamentoVal)

                    ImportoP = Math.Round(ImportoP, 2)
                    C_val = C_val & ImportoP

                    C_val = Replace(C_val, ",", ".")
                    Stringa = Space(25) & "<Amt> Importo Debito : " & C_val & "</Amt>"
                    AggiungiTesto(Stringa)
                End If
            End If

            Stringa = Space(20) & "</Dtls>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</RgltryRptg>"
            AggiungiTesto(Stringa)
        End If


        ' RmtInf is written only when Description or MaxNumFatt is present, Description winning;
        ' with neither, the whole block is left out. The date appended is DataPresentazione, not
        ' the invoice date.
        If Not IsNt(rrcdPag!Description) Then
            Stringa = Space(15) & "<RmtInf>"
            AggiungiTesto(Stringa)
            C_val = "<Ustrd>" & Trim(rrcdPag!Description) & " Data F." & rrcdPag!DataPresentazione
            Stringa = Left(C_val, 130)
            Stringa = Space(20) & Stringa & "</Ustrd>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</RmtInf>"
            AggiungiTesto(Stringa)
        Else
            If Not IsNt(rrcdPag!MaxNumFatt) Then


                Stringa = Space(15) & "<RmtInf>"
                AggiungiTesto(Stringa)
                C_val = "<Ustrd>" & Trim(rrcdPag!MaxNumFatt) & " Data F." & rrcdPag!DataPresentazione
                Stringa = Left(C_val, 130)
                Stringa = Space(20) & Stringa & "</Ustrd>"
                AggiungiTesto(Stringa)

                Stringa = Space(15) & "</RmtInf>"
                AggiungiTesto(Stringa)
            End If
        End If

        Stringa = Space(10) & "</CdtTrfTxInf>"
        AggiungiTesto(Stringa)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' CVS_XML writes one group of Inf lines for each issued payment row that matches the current
    ''' rrcdPag keys and has a customs reason; null fields are skipped one by one.
    ''' </summary>
    Sub CVS_XML()
        'prima del tag <RgltryRptg>
        'da mettere con if importo superiore ai 15000

        On Error GoTo L0

        'STAMPA  DEI DATI RELATIVI ALLA COMPENSAZIONE CREDITIZIA  causale e num
        sql = "Select "
        sql = sql & vbCrLf & " DataDocCVS"
        sql = sql & vbCrLf & " ,TariffaDog"
        sql = sql & vbCrLf & " ,DataDogana"
        sql = sql & vbCrLf & " ,BancaCVS"
        sql = sql & vbCrLf & " ,CausCVS"
        sql = sql & vbCrLf & " ,NumCVS"
        sql = sql & vbCrLf & " ,ImpScaricoCVS"
        sql = sql & vbCrLf & " ,IndDechiarazione"
        sql = sql & vbCrLf & " ,TipoResa"
        sql = sql & vbCrLf & " ,SpeseCif"
        sql = sql & vbCrLf & " ,PaeseBen"
        sql = sql & vbCrLf & " From FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdFornitore=" & Val(rrcdPag!idFornitore & "")
        'non certo giusto
        sql = sql & vbCrLf & " AND idprogettoRendiconto =" & Val(rrcdPag!idProgettoRendiconto & "")
        sql = sql & vbCrLf & " AND IdSedeCompetenza =" & Val(rrcdPag!idSedeCompetenza & "")
        sql = sql & vbCrLf & " AND NumeroDistinta=" & Val(rrcdPag!NumeroDistinta & "")
        sql = sql & vbCrLf & " AND IdValutaOr=" & Val(rrcdPag!idvalutaOr & "")
        sql = sql & vbCrLf & " AND Emetti=1"
        sql = sql & vbCrLf & " AND (Estero=1 or IdStato> 1)"
        sql = sql & vbCrLf & " AND NOT CausCVS is NULL"
        ' This opens the shared rrcd20, so rrcd20 must be closed when CVS_XML is called;
        ' XMLSepaTesta closes it before returning.
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockBatchOptimistic)

        Do Until rrcd20.EOF

            Dim Causale As String

            If Not IsDBNull(rrcd20!CausCVS) Then
                Causale = Trim(rrcd20!CausCVS)
                Stringa = Space(30) & "<Inf> Causale Doganale : " & Causale & "</Inf>"
                AggiungiTesto(Stringa)
            End If
            Dim DataDoc As String
            If Not IsDBNull(rrcd20!DataDocCVS) Then
                ' The dates pass through CDate into a String variable, so they are written in the
                ' current culture's short date format.
                DataDoc = CDate(rrcd20!DataDocCVS)
                Stringa = Space(30) & "<Inf> Data Documento : " & DataDoc & "</Inf>"
                AggiungiTesto(Stringa)
            End If
            Dim DataDog As String
            If Not IsDBNull(rrcd20!DataDogana) Then
                DataDog = CDate(rrcd20!DataDogana)
                Stringa = Space(30) & "<Inf> Data Documento Dogana : " & DataDog & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!TariffaDog) Then
                Dim Tariffa As String
                Tariffa = Trim(rrcd20!TariffaDog)
                ' The customs tariff is limited to its first five characters, and the CVS number
                ' to 35.
                Tariffa = Left(Tariffa, 5)
                Stringa = Space(30) & "<Inf> Tariffa doganale : " & Tariffa & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!NumCVS) Then
                Dim NumeroCvs As String
                NumeroCvs = Trim(rrcd20!NumCVS)
                NumeroCvs = Left(NumeroCvs, 35)
                Stringa = Space(30) & "<Inf> Numero CVS : " & NumeroCvs & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!BancaCVS) Then
                Dim Banca As String
                ' The bank is the first five characters of BancaCVS with trailing blanks removed.
                Banca = RTrim(Left(rrcd20!BancaCVS, 5))
                Banca = Left(Banca, 35)
                Stringa = Space(30) & "<Inf> Banca CVS : " & Banca & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!ImpScaricoCVS) Then
                Dim ImportoScarico As Decimal
                ' The trimmed text is converted to Decimal and back to text with the current
                ' culture, so the decimal separator written is the culture's own and is not
                ' replaced by a dot.
                ImportoScarico = Trim(rrcd20!ImpScaricoCVS)
                Stringa = Space(30) & "<Inf> Importo scarico CVS : " & ImportoScarico & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!IndDechiarazione) Then
                Dim Dichiarazione As String
                Dichiarazione = Trim(rrcd20!IndDechiarazione)
                ' Like without wildcards is an exact match here, so only the single letters "S",
                ' "Y" or "D" produce the line; any other value writes nothing.
                If Dichiarazione Like "S" Or Dichiarazione Like "Y" Or Dichiarazione Like "D" Then
                    Stringa = Space(30) & "<Inf> Dichiarazione Emessa " & Dichiarazione & "</Inf>"
                    AggiungiTesto(Stringa)
                End If
            End If

            If Not IsDBNull(rrcd20!Tiporesa) Then
                Dim Resa As String
                Resa = Trim(rrcd20!Tiporesa)
                Resa = Left(Resa, 35)
                Stringa = Space(30) & "<Inf> Tipo resa : " & Resa & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!SpeseCif) Then
                Dim Spese As Decimal
                Spese = Trim(rrcd20!SpeseCif)
                Stringa = Space(30) & "<Inf> SPESE C.I.F. : " & Spese & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            If Not IsDBNull(rrcd20!PaeseBen) Then
                Dim Paese As String
                Paese = Trim(rrcd20!PaeseBen)
                Paese = Left(Paese, 35)
                Stringa = Space(30) & "<Inf> Paese Beneficiario : " & Paese & "</Inf>"
                AggiungiTesto(Stringa)
            End If

            ' Without this move the loop would never reach EOF.
            rrcd20.MoveNext()
        Loop
        rrcd20.Close()
        Exit Sub
L0:
        ' Unlike the other routines, an error here shows no message: the failing SQL text is
        ' passed to SalvaInTxtComando and execution resumes at the next statement.
        SalvaInTxtComando(sql)
        Resume Next


    End Sub

    ''' <summary>
    ''' Returns the Manuale value of the first FornitoriEmettiPagamenti row with that
    ''' NumeroDistinta, or 0 when none matches. It uses its own local recordset, so the shared ones
    ''' are untouched. There is no error handler, so a failing query or a null Manuale raises the
    ''' error to the caller.
    ''' </summary>
    Function F_TipoDistintaP(ByVal C_num As Double) As Integer
        F_TipoDistintaP = 0
        If IsNt(C_num) Then Exit Function
        Dim rrsx As New ADODB.Recordset
        sql = "Select Manuale FROM FornitoriEmettiPagamenti   "
        sql = sql & vbCrLf & "Where NumeroDistinta = " & C_num
        rrsx.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrsx.EOF Then
            F_TipoDistintaP = rrsx!manuale
        End If
        rrsx.Close()
        
    End Function



End Module
