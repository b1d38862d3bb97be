''' <summary>
''' Builds a cross-border (non-SEPA) credit transfer request as XML, one line at a time, handing
''' each line to AggiungiTesto in the order it must appear. XMLNoSepaTesta writes the XML
''' declaration, the group header, the forwarding agent and the opening of the payment block with
''' the debtor's data. It reads company data from the datiazienda table and bank, date and currency
''' data from the current rrcdPag row. RigaCreditoreNoSepa and RigaInvioFdiNoSepa each write one
''' CdtTrfTxInf transaction for the row rrcdPag is on, so they are called after the header, once per
''' payment. The header leaves PmtInf and the root element open, and that is what puts the
''' transactions inside them.
''' </summary>
Module Tr_PagamentoEstero
    ''' <summary>
    ''' Scratch value that XMLNoSepaTesta reuses from step to step; it is reset on entry and
    ''' overwritten before each use, so no value carries over from one element to the next.
    ''' </summary>
    Private C_val As String

    ''' <summary>
    ''' Escapes the five XML special characters through SecurityElement.Escape, so a name such as "A
    ''' &amp; B" becomes "A &amp;amp; B". Nothing gives an empty string instead of failing, which
    ''' lets callers pass an absent value and get an empty element.
    ''' </summary>
    Private Function TestoXml(ByVal valore As String) As String
        If valore Is Nothing Then Return ""
        Return System.Security.SecurityElement.Escape(valore)
    End Function
    ''' <summary>
    ''' Writes everything that comes before the transactions. NrDisposizioni and TotaleDistinta fill
    ''' the count and control sum, StringaDistinta becomes both the message id and the payment block
    ''' id, and Identificativo and CBI identify the initiating party. Bank, date, currency and
    ''' account-type values come from the row rrcdPag is on, so rrcdPag must be open and positioned
    ''' before the call.
    ''' </summary>
    Sub XMLNoSepaTesta(ByVal NrDisposizioni As Integer, ByVal TotaleDistinta As Decimal, ByVal StringaDistinta As String, ByVal Identificativo As String, ByVal CBI As String)

        C_val = ""

        ' Any runtime error jumps to L0, which shows the message and resumes at the next
        ' statement, so a failing line is dropped and the rest of the header is still written.
        On Error GoTo L0
        sql = "select * from datiazienda"

        ' rrcd20 must be closed on entry, since opening an ADO recordset that is already open
        ' raises an error; it is closed again at the end of the method. Only the first datiazienda
        ' row is read.
        rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Stringa = "<?xml version=""1.0"" encoding=""utf-8""?>"
        AggiungiTesto(Stringa)
        Stringa = "<CBIPaymentRequest"
        AggiungiTesto(Stringa)
        ' The namespace goes out as a separate line, so the root start tag spans two lines and is
        ' complete only after this one.
        Stringa = "xmlns = ""urn:CBI:xsd:CBICrossBorderPaymentRequest.00.01.01"">"
        AggiungiTesto(Stringa)
        ' Nesting is shown with Space in steps of five per level; this only affects how the file
        ' reads, not what the XML means.
        Stringa = Space(5) & "<GrpHdr>"
        AggiungiTesto(Stringa)
        Dim wStringaDistinta As String
        ' The message id is derived from the file name: "NONSEPA" is shortened to "NS" and the
        ' ".XML" extension dropped, so "NONSEPA_001.XML" gives "NS_001". The same value is reused
        ' for PmtInfId.
        C_val = Replace(StringaDistinta, "NONSEPA", "NS")
        C_val = Replace(C_val, ".XML", "")
        wStringaDistinta = C_val
        Stringa = Space(10) & "<MsgId>" & wStringaDistinta & "</MsgId>"
        AggiungiTesto(Stringa)

        ' Invariant culture and the quoted literal T give a fixed
        ' year-month-dayThour:minute:second layout in local time with no offset, whatever the
        ' machine's regional settings are.
        C_val = Now.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        Stringa = Space(10) & "<CreDtTm>" & C_val & "</CreDtTm>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "<NbOfTxs>" & NrDisposizioni & "</NbOfTxs>"
        AggiungiTesto(Stringa)
        ' The Decimal total is turned into text with the current culture, and then any comma
        ' becomes a dot, so the control sum always uses a point: 1500,75 is written as 1500.75.
        C_val = Replace(TotaleDistinta, ",", ".")
        Stringa = Space(10) & "<CtrlSum>" & C_val & "</CtrlSum>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "<InitgPty>"
        AggiungiTesto(Stringa)

        ' The company name is trimmed and escaped here; the same name is written again as the
        ' debtor name in the payment block.
        C_val = rrcd20!Nome
        C_val = Trim(C_val)
        Stringa = Space(15) & "<Nm>" & TestoXml(C_val) & "</Nm>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "<Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<OrgId>"
        AggiungiTesto(Stringa)
        Stringa = Space(25) & "<Othr>"
        AggiungiTesto(Stringa)
        ' Identificativo and CBI are written exactly as passed, with no trim or escaping, so
        ' callers must supply text that is already valid inside XML.
        Stringa = Space(30) & "<Id>" & Identificativo & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(30) & "<Issr>" & CBI & "</Issr>"
        AggiungiTesto(Stringa)
        Stringa = Space(25) & "</Othr>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</OrgId>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "</InitgPty>"
        AggiungiTesto(Stringa)

        Stringa = Space(5) & "</GrpHdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(5) & "<FwdgAgt>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "<FinInstnId>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "<ClrSysMmbId>"
        AggiungiTesto(Stringa)
        ' MIOAbi from the current payment row is the forwarding agent's clearing member id; the
        ' same field is written again as the debtor agent's member id.
        C_val = rrcdPag!MIOAbi
        C_val = Trim(C_val)
        Stringa = Space(20) & "<MmbId>" & C_val & "</MmbId>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</ClrSysMmbId>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "</FinInstnId>"
        AggiungiTesto(Stringa)
        Stringa = Space(5) & "</FwdgAgt>"
        AggiungiTesto(Stringa)

        Stringa = Space(5) & "<PmtInf>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "<PmtInfId>" & wStringaDistinta & "</PmtInfId>"
        AggiungiTesto(Stringa)
        ' Payment method, batch booking and service level are constants, the same in every header
        ' this method writes.
        Stringa = Space(10) & "<PmtMtd>TRA</PmtMtd>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "<BtchBookg>false</BtchBookg>"
        AggiungiTesto(Stringa)


        Stringa = Space(10) & "<PmtTpInf>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "<SvcLvl>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<Cd>SDVA</Cd>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</SvcLvl>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "</PmtTpInf>"
        AggiungiTesto(Stringa)

        ' The requested execution date is built as year-month-day with dashes, so it does not
        ' depend on the culture, as the creation time above does not.
        C_val = Year(rrcdPag!DataPresentazione)
        C_val = C_val & "-"
        C_val = C_val & FormatIntZero(Month(rrcdPag!DataPresentazione), 2, "0")
        C_val = C_val & "-"
        C_val = C_val & FormatIntZero(Day(rrcdPag!DataPresentazione), 2, "0")
        Stringa = Space(10) & "<ReqdExctnDt>" & C_val & "</ReqdExctnDt>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<Dbtr>"
        AggiungiTesto(Stringa)

        C_val = rrcd20!nome
        C_val = Trim(C_val)
        Stringa = Space(15) & "<Nm>" & TestoXml(C_val) & "</Nm>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PstlAdr>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<AdrTp>ADDR</AdrTp>"
        AggiungiTesto(Stringa)
        ' Each address part is written only when the IsNothing.IsNt check on its field fails, so a
        ' missing street, postcode, town or province leaves that element out instead of writing it
        ' empty.
        If Not IsNothing.IsNt(rrcd20!Via) Then
            C_val = rrcd20!Via
            C_val = Trim(C_val)
            Stringa = Space(20) & "<StrtNm>" & TestoXml(C_val) & "</StrtNm>"
            AggiungiTesto(Stringa)
        End If
        If Not IsNothing.IsNt(rrcd20!CAP) Then
            C_val = rrcd20!CAP
            C_val = Trim(C_val)
            Stringa = Space(20) & "<PstCd>" & TestoXml(C_val) & "</PstCd>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNothing.IsNt(rrcd20!Città) Then
            C_val = rrcd20!Città
            C_val = Trim(C_val)
            Stringa = Space(20) & "<TwnNm>" & TestoXml(C_val) & "</TwnNm>"
            AggiungiTesto(Stringa)
        End If
        If Not IsNothing.IsNt(rrcd20!Provincia) Then
            C_val = rrcd20!Provincia
            C_val = Trim(C_val)
            Stringa = Space(20) & "<CtrySubDvsn>" & TestoXml(C_val) & "</CtrySubDvsn>"
            AggiungiTesto(Stringa)
        End If

        ' The company's state id selects the value CaricaValore returns from Stati.ISOIban. Only
        ' its first two characters are kept, and they serve both as the address country and as the
        ' country of residence.
        Dim wIdStato As Double = rrcd20!IdStato
        Dim wSigla As String
        wSigla = CaricaValore("Stati", "ISOIban", "idStato", wIdStato)
        Dim wSigla2 As String

        wSigla2 = wSigla
        wSigla2 = Left(wSigla2, 2)
        Stringa = Space(20) & "<Ctry>" & wSigla2 & "</Ctry>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<OrgId>"
        AggiungiTesto(Stringa)
        ' The company's Codicefiscale, trimmed and escaped, is the organisation id, and the issuer
        ' is the fixed value ADE.
        C_val = rrcd20!Codicefiscale
        C_val = Trim(C_val)
        Stringa = Space(25) & "<Id>" & TestoXml(C_val) & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(25) & "<Issuer>ADE</Issuer>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</OrgId>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Id>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<CtryOfRes>" & wSigla2 & "</CtryOfRes>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "</Dbtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<DbtrAcct>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "<Id>"
        AggiungiTesto(Stringa)
        ' The debtor IBAN is trimmed and every inner space is removed, so "AB12 3456 7890" becomes
        ' "AB1234567890".
        C_val = Trim(rrcdPag!MIOIban)
        C_val = Trim(C_val)
        C_val = Replace(C_val, " ", "")
        Stringa = Space(20) & "<IBAN>" & C_val & "</IBAN>"
        AggiungiTesto(Stringa)

        Dim wSiglaValuta As String
        ' The account currency is the first three characters of the value CaricaValore returns
        ' from Valute.Descrizione for rrcdPag's idvaluta.
        wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!idvaluta)
        Dim wSiglaValuta2 As String
        wSiglaValuta2 = wSiglaValuta
        wSiglaValuta2 = Left(wSiglaValuta2, 3)
        Stringa = Space(20) & "<Ccy>" & wSiglaValuta2 & "</Ccy>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "</DbtrAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<Tp>"
        AggiungiTesto(Stringa)
        ' The account type code LOAN is added only when ContoAnticipi equals 1; for any other
        ' value the Tp element is written with nothing inside it.
        If rrcdPag!ContoAnticipi = 1 Then
            Stringa = Space(15) & "<Cd>LOAN</Cd>"
            AggiungiTesto(Stringa)
        End If
        Stringa = Space(10) & "</Tp>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "<DbtrAgt>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "<FinInstnId>"
        AggiungiTesto(Stringa)

        ' The debtor BIC is optional and depends on MIOSwift, while the clearing member id is
        ' always written.
        If Not IsNothing.IsNt(rrcdPag!MIOSwift) Then
            C_val = rrcdPag!MIOSwift
            C_val = Trim(C_val)
            Stringa = Space(20) & "<BIC>" & C_val & "</BIC>"
            AggiungiTesto(Stringa)
        End If
        Stringa = Space(20) & "<ClrSysMmbId>"
        AggiungiTesto(Stringa)
        C_val = rrcdPag!MIOABI
        C_val = Trim(C_val)

        Stringa = Space(25) & "<MmbId>" & C_val & "</MmbId>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</ClrSysMmbId>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</FinInstnId>"
        AggiungiTesto(Stringa)
        Stringa = Space(10) & "</DbtrAgt>"
        AggiungiTesto(Stringa)
        ' V_vellalor chooses who pays the charges: the creditor (CRED) or both parties (SHAR).
        If V_vellalor Then
            Stringa = Space(10) & "<ChrgBr>CRED</ChrgBr>"
            AggiungiTesto(Stringa)
        Else
            Stringa = Space(10) & "<ChrgBr>SHAR</ChrgBr>"
            AggiungiTesto(Stringa)
        End If


        ' The closing Ccy repeats the currency lookup for IdValuta, this time uppercased. It is
        ' the last line the header writes, and PmtInf is left open for the transactions.
        Dim wSiglaValuta1 As String
        wSiglaValuta1 = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValuta)
        Dim wSiglaValuta21 As String
        wSiglaValuta21 = wSiglaValuta1
        wSiglaValuta21 = Left(wSiglaValuta21, 3)
        wSiglaValuta21 = wSiglaValuta21.ToUpper()
        Stringa = Space(10) & "<Ccy>" & wSiglaValuta21 & "</Ccy>"
        AggiungiTesto(Stringa)

        ' Closing rrcd20 frees it for the next call. Because errors resume at the next statement,
        ' this line is still reached after an earlier failure.
        rrcd20.Close()
        Return

L0:
        ' The error is only shown in a message box; the caller gets no signal, and execution goes
        ' on with the next statement.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Writes one CdtTrfTxInf for a supplier payment from the current rrcdPag row, and NumeroPr
    ''' becomes the instruction id. It queries contatti, Stati and FornitoriEmettiPagamenti through
    ''' rrcd0 and rrcd30, which must be closed on entry. When matching FornitoriEmettiPagamenti rows
    ''' with a CausCVS value exist for a large foreign payment, it calls CVS_XML after the
    ''' regulatory amount.
    ''' </summary>
    Sub RigaCreditoreNoSepa(ByVal NumeroPr)


        Dim wString As String = ""


        On Error GoTo L0

        Dim Stringa As String = Space(10) & "<CdtTrfTxInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtId>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<InstrId>" & NumeroPr & "</InstrId>"
        AggiungiTesto(Stringa)


        wString = ""
        ' EndToEndId is built from fixed-width parts: the supplier id (width 10), then the
        ' presentation date, with RSet right-aligning year, month and day into 4, 2 and 2
        ' characters. Next comes the transaction number (width 10, or ten 9s when absent), then
        ' Id_SedeGlobale (width 3). When each FormatIntZero result fills its width, the id is
        ' 10+8+10+3 = 31 characters long.
        wString = FormatIntZero(rrcdPag!idFornitore, 10, "0")
        wString = wString & RSet(Year(rrcdPag!DataPresentazione), 4)
        wString = wString & RSet(Month(rrcdPag!DataPresentazione), 2)
        wString = wString & RSet(Day(rrcdPag!DataPresentazione), 2)
        If IsNothing.IsNt(rrcdPag!NumeroTransazione) Then
            wString = wString & "9999999999"
        Else
            wString = wString & FormatIntZero(rrcdPag!NumeroTransazione, 10, "0")
        End If
        wString = wString & FormatIntZero(Id_SedeGlobale, 3, "0")


        Stringa = Space(20) & "<EndToEndId>" & wString & "</EndToEndId>"
        AggiungiTesto(Stringa)

        ' UETR is added only when UUIC is present, and it is written as stored, with no escaping.
        If Not IsNothing.IsNt(rrcdPag!UUIC) Then
            Stringa = Space(20) & "<UETR>" & rrcdPag!UUIC & "</UETR>"
            AggiungiTesto(Stringa)
        End If

        Stringa = Space(15) & "</PmtId>"
        AggiungiTesto(Stringa)

        ' Category purpose is always SUPP for this transaction type.
        Stringa = Space(15) & "<PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<CtgyPurp>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<Cd>SUPP</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</CtgyPurp>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PmtTpInf>"
        AggiungiTesto(Stringa)


        Stringa = Space(15) & "<Amt>"
        AggiungiTesto(Stringa)

        ' When idvaluta equals idvalutaOR, the amount is an InstdAmt taken from ImportoPagamento;
        ' otherwise it is an EqvtAmt in the original currency, taken from ImportoPagamentoVal. In
        ' both cases the withholding amount in the same currency is subtracted when present.
        If rrcdPag!idvaluta = rrcdPag!idvalutaOR Then
            Dim wSiglaValuta As String
            wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValuta)
            Dim wSiglaValuta2 As String
            wSiglaValuta2 = wSiglaValuta
            wSiglaValuta2 = Left(wSiglaValuta2, 3)
            wSiglaValuta2 = wSiglaValuta2.ToUpper()
            wString = Space(20) & "<InstdAmt Ccy=""" & wSiglaValuta2 & """>"
            Dim w_importo As Decimal = rrcdPag!ImportoPagamento
            If Not IsNothing.IsNt(rrcdPag!ImportoRitenuta) Then
                w_importo = w_importo - rrcdPag!ImportoRitenuta
            End If
            ' Math.Round on a Decimal rounds half to even, so 10.125 gives 10.12 and 10.135 gives
            ' 10.14. Then the culture's comma becomes a dot. For example, ImportoPagamento 1000
            ' less ImportoRitenuta 200.255 is 799.745, which rounds to 799.74 and is written as
            ' 799.74.
            w_importo = Math.Round(w_importo, 2)
            wString = wString & w_importo
            wString = Replace(wString, ",", ".")
            Stringa = wString & "</InstdAmt>"
        Else
            Dim wSiglaValuta As String
            wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValutaOR)
            Dim wSiglaValuta2 As String
            wSiglaValuta2 = wSiglaValuta
            wSiglaValuta2 = Left(wSiglaValuta2, 3)
            wSiglaValuta2 = wSiglaValuta2.ToUpper()
            wString = Space(20) & "<EqvtAmt Ccy=""" & wSiglaValuta2 & """>"
            Dim w_importo As Decimal = rrcdPag!ImportoPagamentoVal
            If Not IsNothing.IsNt(rrcdPag!ImportoRitenutaVal) Then
                w_importo = w_importo - rrcdPag!ImportoRitenutaVal
            End If
            w_importo = Math.Round(w_importo, 2)
            wString = wString & w_importo
            wString = Replace(wString, ",", ".")
            Stringa = wString & "</EqvtAmt>"
        End If
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Amt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<CdtrAgt>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<FinInstnId>"
        AggiungiTesto(Stringa)

        ' The creditor BIC is optional; the bank name and current account number inside CdtrAgt
        ' are always written, trimmed and escaped.
        If Not IsNothing.IsNt(rrcdPag!SWIFT) Then
            Stringa = Space(25) & "<BICFI>" & TestoXml(Trim(rrcdPag!SWIFT)) & "</BICFI>"
            AggiungiTesto(Stringa)
        End If

        wString = ""
        wString = Trim(rrcdPag!banca)
        Stringa = Space(25) & "<CdtrAgt>" & TestoXml(wString) & "</CdtrAgt>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<CdtrAgtAcct>" & TestoXml(Trim(rrcdPag!CCorrente)) & "</CdtrAgtAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</FinInstnId>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</CdtrAgt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Cdtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Nm>" & TestoXml(Trim(rrcdPag!Intestatario)) & "</Nm>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<PstlAdr>"
        AggiungiTesto(Stringa)

        ' wString builds a one-line address in which each present part is prefixed with a space.
        ' Postcode 12345, town Town, province PR and country XX give " 12345 Town PR XX", leading
        ' space included. Only the town also gets its own TwnNm element.
        wString = ""

        If Not IsNothing.IsNt(rrcdPag!CAP) Then
            wString = wString & Space(1) & Trim(rrcdPag!CAP)
        End If

        If Not IsNothing.IsNt(rrcdPag!Città) Then
            wString = wString & Space(1) & Trim(rrcdPag!Città)
            Stringa = Space(25) & "<TwnNm>" & TestoXml(Trim(rrcdPag!Città)) & "</TwnNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNothing.IsNt(rrcdPag!StatoOProvincia) Then
            wString = wString & Space(1) & Trim(rrcdPag!StatoOProvincia)
        End If


        ' The creditor's country comes from the supplier's contact joined to Stati. When no row
        ' matches it stays "IT". Either way only the first two trimmed characters are kept, and
        ' they feed Ctry, the address line and CtryOfRes.
        sql = "SELECT  stati.ISOIban  From contatti INNER JOIN stati ON contatti.IdStato = stati.IdStato WHERE IdContatto =" & rrcdPag!IdFornitore

        Dim wCodStato As String = "IT"
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                wCodStato = .Fields(0).Value
            End If
            .Close()
        End With
        wCodStato = Left(Trim(wCodStato), 2)

        Stringa = Space(25) & "<Ctry>" & TestoXml(wCodStato) & "</Ctry>"
        AggiungiTesto(Stringa)

        wString = wString & Space(1) & wCodStato

        ' The 70-character cut applies to the whole line, including the country appended last, so
        ' with a long address the country code is the first thing cut.
        wString = Left(wString, 70)
        Stringa = Space(25) & "<AdrLine>" & TestoXml(wString) & "</AdrLine>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Id>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<OrgId>"
        AggiungiTesto(Stringa)

        ' The creditor id falls back in order: the tax code with issuer ADE, then the holder name
        ' as a private id, then the SWIFT code. When none is present, OrgId is written with
        ' nothing inside it.
        If Not IsNothing.IsNt(rrcdPag!Codicefiscale) Then
            wString = Trim(rrcdPag!Codicefiscale)
            Stringa = Space(30) & "<Othr>" & TestoXml(wString) & "</Othr>"
            AggiungiTesto(Stringa)
            Stringa = Space(30) & "<Issr>ADE</Issr>"
            AggiungiTesto(Stringa)
        Else
            If Not IsNothing.IsNt(rrcdPag!Intestatario) Then
                Stringa = Space(30) & "<Other>"
                AggiungiTesto(Stringa)

                Stringa = Space(35) & "<PrvtId>" & TestoXml(rrcdPag!Intestatario) & "</PrvtId>"
                AggiungiTesto(Stringa)

                Stringa = Space(30) & "</Other>"
                AggiungiTesto(Stringa)
            Else
                If Not IsNothing.IsNt(rrcdPag!Swift) Then
                    wString = Trim(rrcdPag!Swift)
                    Stringa = Space(30) & "<BICOrBEI>" & TestoXml(wString) & "</BICOrBEI>"
                    AggiungiTesto(Stringa)
                End If
            End If
        End If
        Stringa = Space(25) & "</OrgId>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</Id>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<CtryOfRes>" & TestoXml(wCodStato) & "</CtryOfRes>"
        AggiungiTesto(Stringa)


        Stringa = Space(15) & "</Cdtr>"
        AggiungiTesto(Stringa)


        Stringa = Space(15) & "<CdtrAcct>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<Id>"
        AggiungiTesto(Stringa)
        ' The account is written as an IBAN (at most 34 characters) only when the creditor's state
        ' has UseIban = 1 in Stati and the trimmed iban passes the IsNothing.IsNt check. Otherwise
        ' an Othr block holds the optional SWIFT code and the current account number.
        Dim wCont_iban As String = ""

        If Not IsDBNull(rrcdPag!iban) Then
            wCont_iban = Trim(rrcdPag!iban)
        End If

        Dim wIdStato As Double = rrcdPag!idStato
        Dim wFlIban As Boolean = False

        ' rrcd0 is reused for this lookup and closed right after, so it is free for later calls.
        ' Any returned row at all sets wFlIban, so the query is only an existence test.
        sql = "Select UseIban from Stati where UseIban = 1 and  IdStato = " & wIdStato
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                wFlIban = True
            End If
            .Close()
        End With

        If wFlIban And Not IsNothing.IsNt(wCont_iban) Then
            wString = Trim(rrcdPag!iban)
            wString = Left(wString, 34)
            Stringa = Space(25) & "<IBAN>" & TestoXml(wString) & "</IBAN>"
            AggiungiTesto(Stringa)
        Else
            Stringa = Space(25) & "<Othr>"
            AggiungiTesto(Stringa)

            If Not IsNothing.IsNt(rrcdPag!Swift) Then
                wString = Trim(rrcdPag!Swift)
                Stringa = Space(30) & "<BICOrBEI>" & TestoXml(wString) & "</BICOrBEI>"
                AggiungiTesto(Stringa)
            End If
            wString = Trim(rrcdPag!CCorrente)
            Stringa = Space(30) & "<Id>" & TestoXml(Trim(wString)) & "</Id>"
            AggiungiTesto(Stringa)
            Stringa = Space(25) & "</Othr>"
            AggiungiTesto(Stringa)
        End If
        Stringa = Space(20) & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</CdtrAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Purp>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Cd>SUPP</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Purp>"
        AggiungiTesto(Stringa)

        ' State id 1 gets no regulatory reporting block. For any other state, an original-currency
        ' amount below 15000 gets the code INF, and 15000 or more leads to the
        ' FornitoriEmettiPagamenti lookup; for example, exactly 15000 takes the lookup path.
        If rrcdPag("idStato") = 1 Then

        Else
            Stringa = Space(15) & "<RgltryRptg>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<DbtCdtRptgInd>DEB</DbtCdtRptgInd>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<Dtls>"
            AggiungiTesto(Stringa)


            If rrcdPag("idStato") = 1 Then
                Stringa = Space(25) & "<Cd>CDV</Cd>"
                AggiungiTesto(Stringa)
            Else
                If rrcdPag!ImportoPagamentoVal < 15000 Then
                    Stringa = Space(25) & "<Cd>INF</Cd>"
                    AggiungiTesto(Stringa)
                Else
                    ' The query matches rows with the same supplier, project, site, batch and
                    ' original currency that are marked for issue, are foreign, and have a CausCVS
                    ' value. Whether any such row exists decides between EMI and CVA.
                    sql = "Select "
                    sql = sql & vbCrLf & " DataDocCVS"
                    sql = sql & vbCrLf & " From FornitoriEmettiPagamenti"
                    sql = sql & vbCrLf & " WHERE "
                    sql = sql & vbCrLf & " IdFornitore=" & rrcdPag!IdFornitore
                    sql = sql & vbCrLf & " AND idprogettoRendiconto =" & rrcdPag!idprogettoRendiconto
                    sql = sql & vbCrLf & " AND IdSedeCompetenza =" & rrcdPag!IdSedeCompetenza
                    sql = sql & vbCrLf & " AND NumeroDistinta=" & rrcdPag!NumeroDistinta
                    sql = sql & vbCrLf & " AND IdValutaOr=" & rrcdPag!IdValutaOr
                    sql = sql & vbCrLf & " AND Emetti=1"
                    sql = sql & vbCrLf & " AND (Estero=1 or IdStato> 1)"
                    sql = sql & vbCrLf & " AND NOT CausCVS is NULL"

                    rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

                    ' With no matching row the code is EMI, followed by the original-currency
                    ' amount, rounded and dot-separated; no withholding is subtracted here. An
                    ' ImportoPagamentoVal of 20000,5 is written as 20000.5.
                    If rrcd30.EOF Then

                        Stringa = Space(25) & "<Cd>EMI</Cd>"
                        AggiungiTesto(Stringa)

                        Dim wSiglaValuta As String
                        wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValutaOR)
                        Dim wSiglaValuta2 As String
                        wSiglaValuta2 = wSiglaValuta
                        wSiglaValuta2 = Left(wSiglaValuta2, 3)
                        wSiglaValuta2 = wSiglaValuta2.ToUpper()
                        wString = ""
                        Dim w_importo As Decimal = rrcdPag!ImportoPagamentoVal
                        w_importo = Math.Round(w_importo, 2)
                        wString = wString & w_importo
                        wString = Replace(wString, ",", ".")
                        Stringa = Space(25) & "<Amt Ccy=""" & wSiglaValuta2 & """>" & wString & "</Amt>"
                        AggiungiTesto(Stringa)
                    Else
                        ' rrcd30 is closed and then reopened with all columns over the same filter
                        ' before CVA is written. It stays open while CVS_XML runs and is closed
                        ' once after both branches.
                        rrcd30.Close()
                        sql = "Select "
                        sql = sql & vbCrLf & " *"
                        sql = sql & vbCrLf & " From FornitoriEmettiPagamenti"
                        sql = sql & vbCrLf & " WHERE "
                        sql = sql & vbCrLf & " IdFornitore=" & rrcdPag!IdFornitore
                        sql = sql & vbCrLf & " AND idprogettoRendiconto =" & rrcdPag!idprogettoRendiconto
                        sql = sql & vbCrLf & " AND IdSedeCompetenza =" & rrcdPag!IdSedeCompetenza
                        sql = sql & vbCrLf & " AND NumeroDistinta=" & rrcdPag!NumeroDistinta
                        sql = sql & vbCrLf & " AND IdValutaOr=" & rrcdPag!IdValutaOr
                        sql = sql & vbCrLf & " AND Emetti=1"
                        sql = sql & vbCrLf & " AND (Estero=1 or IdStato> 1)"
                        sql = sql & vbCrLf & " AND NOT CausCVS is NULL"
                        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)
                        If Not rrcd30.EOF Then
                            Stringa = Space(25) & "<Cd>CVA</Cd>"
                            AggiungiTesto(Stringa)

                            Dim wSiglaValuta As String
                            wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValutaOR)
                            Dim wSiglaValuta2 As String
                            wSiglaValuta2 = wSiglaValuta
                            wSiglaValuta2 = Left(wSiglaValuta2, 3)
                            wSiglaValuta2 = wSiglaValuta2.ToUpper()
                            wString = ""
                            Dim w_importo As Decimal = rrcdPag!ImportoPagamentoVal
                            w_importo = Math.Round(w_importo, 2)
                            wString = wString & w_importo
                            wString = Replace(wString, ",", ".")
                            Stringa = Space(25) & "<Amt Ccy=""" & wSiglaValuta2 & """>" & wString & "</Amt>"
                            AggiungiTesto(Stringa)
                            ' CVS_XML is called after the CVA code and amount, so anything it
                            ' writes lands inside Dtls before Dtls is closed.
                            CVS_XML()

                        End If
                    End If
                    rrcd30.Close()
                End If
            End If



            Stringa = Space(20) & "</Dtls>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</RgltryRptg>"
            AggiungiTesto(Stringa)
        End If

        Stringa = Space(15) & "<RmtInf>"
        AggiungiTesto(Stringa)


        ' The remittance text uses the first present of these: invoice number with date, notes, or
        ' invoice date alone. When none is present the element is written empty, as
        ' "<Ustrd></Ustrd>".
        wString = "<Ustrd>"
        If Not IsNothing.IsNt(rrcdPag!MaxNumFatt) Then
            wString = "<Ustrd>Pagamento fattura " & Trim(rrcdPag!MaxNumFatt) & " Data F." & rrcdPag!MaxDataFatt
        ElseIf Not IsNothing.IsNt(rrcdPag!Note) Then
            wString = "<Ustrd>Pagamento fatture " & Trim(rrcdPag!Note)
        ElseIf Not IsNothing.IsNt(rrcdPag!MaxDataFatt) Then
            wString = "<Ustrd>Pagamento fattura del " & rrcdPag!MaxDataFatt
        End If

        ' The 130-character cut counts the 7-character "<Ustrd>" prefix, so at most 123 characters
        ' of text remain. The prefix is split off again with Mid from position 8 so that only the
        ' text after it is escaped.
        Stringa = Left(wString, 130)
        If Left(Stringa, 7) = "<Ustrd>" Then
            Stringa = "<Ustrd>" & TestoXml(Mid(Stringa, 8))
        End If

        Stringa = Space(20) & Stringa & "</Ustrd>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</RmtInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(10) & "</CdtTrfTxInf>"
        AggiungiTesto(Stringa)

        ' Return keeps normal flow away from the L0 handler below.
        Return


' Errors behave as in the header: a message, then the next statement, so a failed lookup still
' lets the transaction close with its remaining elements.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Writes one CdtTrfTxInf whose EndToEndId is keyed on IdProgettoRendiconto and
    ''' IdSedeCompetenza instead of the supplier. Its layout follows RigaCreditoreNoSepa except for
    ''' the country lookup, the purpose ACCT, the regulatory amount and the remittance text. No
    ''' withholding is subtracted, and large amounts always get EMI, with no
    ''' FornitoriEmettiPagamenti query and no call to CVS_XML.
    ''' </summary>
    Sub RigaInvioFdiNoSepa(ByVal NumeroPr)

        Dim wString As String = ""

        On Error GoTo L0

        Dim Stringa As String = Space(10) & "<CdtTrfTxInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtId>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<InstrId>" & NumeroPr & "</InstrId>"
        AggiungiTesto(Stringa)


        wString = ""
        ' The id is the project id (width 10), IdSedeCompetenza (width 3), the date as 4+2+2
        ' characters via RSet, the transaction number in width 7 (or seven 9s), and Id_SedeGlobale
        ' (width 3). When each part fills its width that makes 10+3+8+7+3 = 31 characters, the
        ' same length as the supplier form.
        wString = FormatIntZero(rrcdPag!IdProgettoRendiconto, 10, "0")
        wString = wString & FormatIntZero(rrcdPag!IdSedeCompetenza, 3, "0")
        wString = wString & RSet(Year(rrcdPag!DataPresentazione), 4)
        wString = wString & RSet(Month(rrcdPag!DataPresentazione), 2)
        wString = wString & RSet(Day(rrcdPag!DataPresentazione), 2)
        If IsNothing.IsNt(rrcdPag!NumeroTransazione) Then
            wString = wString & "9999999"
        Else
            wString = wString & FormatIntZero(rrcdPag!NumeroTransazione, 7, "0")
        End If
        wString = wString & FormatIntZero(Id_SedeGlobale, 3, "0")


        Stringa = Space(20) & "<EndToEndId>" & wString & "</EndToEndId>"
        AggiungiTesto(Stringa)

        If Not IsNothing.IsNt(rrcdPag!UUIC) Then
            Stringa = Space(20) & "<UETR>" & rrcdPag!UUIC & "</UETR>"
            AggiungiTesto(Stringa)
        End If

        Stringa = Space(15) & "</PmtId>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<PmtTpInf>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<CtgyPurp>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<Cd>SUPP</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</CtgyPurp>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</PmtTpInf>"
        AggiungiTesto(Stringa)


        Stringa = Space(15) & "<Amt>"
        AggiungiTesto(Stringa)

        If rrcdPag!idvaluta = rrcdPag!idvalutaOR Then
            Dim wSiglaValuta As String
            wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValuta)
            Dim wSiglaValuta2 As String
            wSiglaValuta2 = wSiglaValuta
            wSiglaValuta2 = Left(wSiglaValuta2, 3)
            wSiglaValuta2 = wSiglaValuta2.ToUpper()
            wString = Space(20) & "<InstdAmt Ccy=""" & wSiglaValuta2 & """>"
            ' Only ImportoPagamento or ImportoPagamentoVal is used, rounded half to even and
            ' written with a dot; no withholding field is read in this method.
            Dim w_importo As Decimal = rrcdPag!ImportoPagamento
            w_importo = Math.Round(w_importo, 2)
            wString = wString & w_importo
            wString = Replace(wString, ",", ".")
            Stringa = wString & "</InstdAmt>"
        Else
            Dim wSiglaValuta As String
            wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValutaOR)
            Dim wSiglaValuta2 As String
            wSiglaValuta2 = wSiglaValuta
            wSiglaValuta2 = Left(wSiglaValuta2, 3)
            wSiglaValuta2 = wSiglaValuta2.ToUpper()
            wString = Space(20) & "<EqvtAmt Ccy=""" & wSiglaValuta2 & """>"
            Dim w_importo As Decimal = rrcdPag!ImportoPagamentoVal
            w_importo = Math.Round(w_importo, 2)
            wString = wString & w_importo
            wString = Replace(wString, ",", ".")
            Stringa = wString & "</EqvtAmt>"
        End If
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</Amt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<CdtrAgt>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<FinInstnId>"
        AggiungiTesto(Stringa)

        If Not IsNothing.IsNt(rrcdPag!SWIFT) Then
            Stringa = Space(25) & "<BICFI>" & TestoXml(Trim(rrcdPag!SWIFT)) & "</BICFI>"
            AggiungiTesto(Stringa)
        End If

        wString = ""
        wString = Trim(rrcdPag!banca)
        Stringa = Space(25) & "<CdtrAgt>" & TestoXml(wString) & "</CdtrAgt>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<CdtrAgtAcct>" & TestoXml(Trim(rrcdPag!CCorrente)) & "</CdtrAgtAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "</FinInstnId>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</CdtrAgt>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Cdtr>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Nm>" & TestoXml(Trim(rrcdPag!Intestatario)) & "</Nm>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<PstlAdr>"
        AggiungiTesto(Stringa)

        wString = ""

        If Not IsNothing.IsNt(rrcdPag!CAP) Then
            wString = wString & Space(1) & Trim(rrcdPag!CAP)
        End If

        If Not IsNothing.IsNt(rrcdPag!Città) Then
            wString = wString & Space(1) & Trim(rrcdPag!Città)
            Stringa = Space(25) & "<TwnNm>" & TestoXml(Trim(rrcdPag!Città)) & "</TwnNm>"
            AggiungiTesto(Stringa)
        End If

        If Not IsNothing.IsNt(rrcdPag!StatoOProvincia) Then
            wString = wString & Space(1) & Trim(rrcdPag!StatoOProvincia)
        End If


        ' The country is read straight from Stati by the row's IdStato and defaults to "IT" when
        ' no row matches. The value is cut to two characters without a trim.
        sql = "SELECT  stati.ISOIban  From  stati  WHERE IdStato =" & rrcdPag!IdStato

        Dim wCodStato As String = "IT"
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                wCodStato = .Fields(0).Value
            End If
            .Close()
        End With
        wCodStato = Left(wCodStato, 2)

        Stringa = Space(30) & "<Ctry>" & TestoXml(wCodStato) & "</Ctry>"
        AggiungiTesto(Stringa)

        wString = wString & Space(1) & wCodStato

        wString = Left(wString, 70)
        Stringa = Space(25) & "<AdrLine>" & TestoXml(wString) & "</AdrLine>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</PstlAdr>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<Id>"
        AggiungiTesto(Stringa)

        Stringa = Space(25) & "<OrgId>"
        AggiungiTesto(Stringa)

        If Not IsNothing.IsNt(rrcdPag!Codicefiscale) Then
            wString = Trim(rrcdPag!Codicefiscale)
            Stringa = Space(30) & "<Othr>" & TestoXml(wString) & "</Othr>"
            AggiungiTesto(Stringa)
            Stringa = Space(30) & "<Issr>ADE</Issr>"
            AggiungiTesto(Stringa)
        Else
            If Not IsNothing.IsNt(rrcdPag!Intestatario) Then
                Stringa = Space(30) & "<Other>"
                AggiungiTesto(Stringa)

                Stringa = Space(35) & "<PrvtId>" & TestoXml(rrcdPag!Intestatario) & "</PrvtId>"
                AggiungiTesto(Stringa)

                Stringa = Space(30) & "</Other>"
                AggiungiTesto(Stringa)
            Else
                If Not IsNothing.IsNt(rrcdPag!Swift) Then
                    wString = Trim(rrcdPag!Swift)
                    Stringa = Space(30) & "<BICOrBEI>" & TestoXml(wString) & "</BICOrBEI>"
                    AggiungiTesto(Stringa)
                End If
            End If
        End If
        Stringa = Space(25) & "</OrgId>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "</Id>"
        AggiungiTesto(Stringa)

        Stringa = Space(20) & "<CtryOfRes>" & TestoXml(wCodStato) & "</CtryOfRes>"
        AggiungiTesto(Stringa)


        Stringa = Space(15) & "</Cdtr>"
        AggiungiTesto(Stringa)


        Stringa = Space(15) & "<CdtrAcct>"
        AggiungiTesto(Stringa)
        Stringa = Space(20) & "<Id>"
        AggiungiTesto(Stringa)
        Dim wCont_iban As String = ""

        If Not IsDBNull(rrcdPag!iban) Then
            wCont_iban = Trim(rrcdPag!iban)
        End If

        Dim wIdStato As Double = rrcdPag!idStato
        Dim wFlIban As Boolean = False

        sql = "Select UseIban from Stati where UseIban = 1 and  IdStato = " & wIdStato
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                wFlIban = True
            End If
            .Close()
        End With

        ' The IBAN-or-Othr choice follows the same rule as for suppliers: an IBAN of at most 34
        ' characters only for states with UseIban = 1 and a present iban.
        If wFlIban And Not IsNothing.IsNt(wCont_iban) Then
            wString = Trim(rrcdPag!iban)
            wString = Left(wString, 34)
            Stringa = Space(25) & "<IBAN>" & TestoXml(wString) & "</IBAN>"
            AggiungiTesto(Stringa)
        Else
            Stringa = Space(25) & "<Othr>"
            AggiungiTesto(Stringa)

            If Not IsNothing.IsNt(rrcdPag!Swift) Then
                wString = Trim(rrcdPag!Swift)
                Stringa = Space(30) & "<BICOrBEI>" & TestoXml(wString) & "</BICOrBEI>"
                AggiungiTesto(Stringa)
            End If
            wString = Trim(rrcdPag!CCorrente)
            Stringa = Space(30) & "<Id>" & TestoXml(Trim(wString)) & "</Id>"
            AggiungiTesto(Stringa)
            Stringa = Space(25) & "</Othr>"
            AggiungiTesto(Stringa)
        End If
        Stringa = Space(20) & "</Id>"
        AggiungiTesto(Stringa)
        Stringa = Space(15) & "</CdtrAcct>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "<Purp>"
        AggiungiTesto(Stringa)

        ' The purpose code here is ACCT, while the category purpose above stays SUPP.
        Stringa = Space(20) & "<Cd>ACCT</Cd>"
        AggiungiTesto(Stringa)

        Stringa = Space(15) & "</Purp>"
        AggiungiTesto(Stringa)

        If rrcdPag("idStato") = 1 Then

        Else
            Stringa = Space(15) & "<RgltryRptg>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<DbtCdtRptgInd>DEB</DbtCdtRptgInd>"
            AggiungiTesto(Stringa)
            Stringa = Space(20) & "<Dtls>"
            AggiungiTesto(Stringa)


            If rrcdPag("idStato") = 1 Then
                Stringa = Space(25) & "<Cd>CDV</Cd>"
                AggiungiTesto(Stringa)
            Else
                ' From 15000 up, the code EMI is followed by currency and amount in a single text
                ' after a fixed label. A description starting with "eur" and an amount of 20000,5
                ' give "EUR 20000.5".
                If rrcdPag!ImportoPagamentoVal < 15000 Then
                    Stringa = Space(25) & "<Cd>INF</Cd>"
                    AggiungiTesto(Stringa)
                Else
                    Stringa = Space(25) & "<Cd>EMI</Cd>"
                    AggiungiTesto(Stringa)
                    Dim wSiglaValuta As String
                    wSiglaValuta = CaricaValore("Valute", "Descrizione", "ID", rrcdPag!IdValutaOR)
                    wString = wSiglaValuta
                    wString = Left(wString, 3)
                    wString = wString.ToUpper()
                    wString = wString & Space(1)

                    Dim w_importo As Decimal
                    w_importo = rrcdPag!ImportoPagamentoVal
                    w_importo = Math.Round(w_importo, 2)
                    wString = wString & w_importo
                    wString = Replace(wString, ",", ".")
                    Stringa = Space(25) & "<Amt> Importo Debito : " & wString & "</Amt>"
                    AggiungiTesto(Stringa)


                End If


            End If
            Stringa = Space(20) & "</Dtls>"
            AggiungiTesto(Stringa)
            Stringa = Space(15) & "</RgltryRptg>"
            AggiungiTesto(Stringa)
        End If

        ' Remittance info is written only when Description or MaxNumFatt is present, with
        ' Description taking precedence. Each is followed by " Data F." and DataPresentazione
        ' converted with the current culture, cut to 130 characters including the "<Ustrd>"
        ' prefix, and escaped after the prefix. Without either field no RmtInf element appears.
        If Not IsNothing.IsNt(rrcdPag!Description) Then


            Stringa = Space(15) & "<RmtInf>"
            AggiungiTesto(Stringa)
            wString = "<Ustrd>" & Trim(rrcdPag!Description) & " Data F." & rrcdPag!DataPresentazione

            Stringa = Left(wString, 130)
            Stringa = "<Ustrd>" & TestoXml(Mid(Stringa, 8))

            Stringa = Space(20) & Stringa & "</Ustrd>"
            AggiungiTesto(Stringa)

            Stringa = Space(15) & "</RmtInf>"
            AggiungiTesto(Stringa)
        ElseIf Not IsNothing.IsNt(rrcdPag!MaxNumFatt) Then

            Stringa = Space(15) & "<RmtInf>"
            AggiungiTesto(Stringa)
            wString = "<Ustrd>" & Trim(rrcdPag!MaxNumFatt) & " Data F." & rrcdPag!DataPresentazione

            Stringa = Left(wString, 130)
            Stringa = "<Ustrd>" & TestoXml(Mid(Stringa, 8))

            Stringa = Space(20) & Stringa & "</Ustrd>"
            AggiungiTesto(Stringa)

            Stringa = Space(15) & "</RmtInf>"
            AggiungiTesto(Stringa)

        End If

        Stringa = Space(10) & "</CdtTrfTxInf>"
        AggiungiTesto(Stringa)
        Return

L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
