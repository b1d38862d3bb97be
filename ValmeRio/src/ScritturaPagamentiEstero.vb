''' <summary>
''' Builds the fixed-width records of a foreign payment file in the UN/EDIFACT PAYORD style: each
''' Carica sub fills one record structure inside ScritturaPagamentoEstero and then passes that
''' record's name to AggiungiPagamentoEstero. Most fields come from the current row of the shared
''' rrcdPag recordset, so it must sit on the payment being written before any per-payment sub runs.
''' Every value is cut and then padded to its field width with Space, FillR, FillL or FormatIntZero.
''' The module-level Stringa and Sql are overwritten by almost every sub, and rrcd30 is opened and
''' closed inside CaricaTPGEP4 and CaricaTPGEP9. The PE record carries the sender SIA, a DDMMYY date
''' and the distinta name, which the EF record repeats along with the disposition count, record
''' count and total.
''' </summary>
Module ScritturaPagamentiEstero

    Public Sub CaricaTPGE(ByVal Data As Date, ByVal StringaDistinta As String)
        With ScritturaPagamentoEstero.TPGEPEG
            .Fill1PE = Space(1).ToCharArray
            .TipoRPE = "PE".ToCharArray
            .SIAMittentePE = F_CodSia.ToCharArray
            .ABIOrdPE = rrcdPag!MioAbi

            ' The date becomes DDMMYY: Day and Month are zero-filled to two digits and only the
            ' last two year digits are kept, so day 5 and month 3 give 0503 followed by those two
            ' digits.
            Dim B As String = Day(Data)
            Dim c As String = Month(Data)
            Dim d As String = Year(Data)
            d = Right(d, 2)
            Dim S As String = FormatIntZero(B, 2, "0")
            S = S & FormatIntZero(c, 2, "0")
            S = S & FormatIntZero(d, 2, "0")
            .DataDoc = S.ToCharArray


            ' Only the first 20 characters of the distinta string are kept; CaricaTPGEEFR cuts the
            ' same string the same way, so both records carry the same document name.
            .NomeDoc = Left(StringaDistinta, 20).ToCharArray
            .RifPEPE = Space(6).ToCharArray
            .Fill2PE = Space(59).ToCharArray
            .TipoFlusso = "I".ToCharArray
            .Qualificatore = "$".ToCharArray

            Dim STRRRR As String = rrcdPag!MioAbi

            STRRRR = FillR(STRRRR, 5)
            .BancaVeicolatore = Space(5).ToCharArray
            .Fill3PE = Space(4).ToCharArray

            .Fill4PE = Space(5).ToCharArray

            AggiungiPagamentoEstero("TPGEPEG")
        End With
    End Sub

    Public Sub CaricaTPGEH1R(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEH1
            .Fill1H1 = Space(1).ToCharArray
            .TipoRH1 = "H1".ToCharArray
            ' Every per-payment record repeats this 7-digit progressive built with filler "0", so
            ' payment 42 gives 0000042 in H1 and in each following record.
            .NrProgrH1 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            .UNH_0065H1 = "PAYORD".ToCharArray

            ' Stringa is the shared module variable; each field is built in it and copied out with
            ' ToCharArray before it is reused for the next field.
            Stringa = "D"
            Stringa = FillR(Stringa, 3)
            .UNH_0052 = Stringa.ToCharArray
            .UNH_0054 = "93A".ToCharArray 'costante
            Stringa = "UN"
            .UNH_0051 = Stringa.ToCharArray
            .Flag1H1 = ("450").ToCharArray

            ' The unique payment reference joins distinta number, Estero flag and current account
            ' with underscores, for example 12, 1 and CC9 give "12_1_CC9", then FillR sets it to
            ' 34 characters.
            Stringa = rrcdPag!NumeroDistinta & "_" & rrcdPag!Estero & "_" & (rrcdPag!cCorrente)
            Stringa = FillR(Stringa, 34)
            .UniqnrPaymH1 = Stringa.ToCharArray
            .Fill2H1 = Space(1).ToCharArray
            Stringa = "9"
            Stringa = FillR(Stringa, 2)
            .Flag2H1 = Stringa.ToCharArray
            .DTM_2379H1 = ("137").ToCharArray

            ' The three dates below are all written as CCYYMMDD: four-digit year, then month and
            ' day zero-filled to two digits. Each is followed by "102", the EDIFACT format code
            ' for that layout.
            Dim D As Date = Date.Today
            Dim G As String = Day(D)
            Dim M As String = Month(D)
            Dim A As String = Year(D)

            Dim S As String = FormatIntZero(A, 4, "0")
            S = S & FormatIntZero(M, 2, "0")
            S = S & FormatIntZero(G, 2, "0")

            ' This date is today's date, not a field of the payment row, and it is paired with
            ' qualifier "137".
            .DataEmPagH1 = S.ToCharArray

            .FormData1H1 = "102".ToCharArray

            .Flag3H1 = ("203").ToCharArray

            ' The execution date comes from datapresentazione and is paired with qualifier "203".
            ' The value date below comes from datavaluta and is paired with "140".
            D = rrcdPag!datapresentazione
            G = Day(D)
            M = Month(D)
            A = Year(D)

            S = FormatIntZero(A, 4, "0")
            S = S & FormatIntZero(M, 2, "0")
            S = S & FormatIntZero(G, 2, "0")
            .DataEsecuzH1 = S.ToCharArray

            .FormData2H1 = "102".ToCharArray
            .Flag4H1 = ("140").ToCharArray

            D = rrcdPag!datavaluta
            G = Day(D)
            M = Month(D)
            A = Year(D)

            S = FormatIntZero(A, 4, "0")
            S = S & FormatIntZero(M, 2, "0")
            S = S & FormatIntZero(G, 2, "0")

            .DataValBenH1 = S.ToCharArray

            .FormData3H1 = "102".ToCharArray

            ' Only an IBAN whose first two characters are exactly "IT" gives transaction type
            ' "DO". Every other IBAN gives "IN", lower-case "it" included.
            If Left(rrcdPag!IBAN, 2) = "IT" Then
                Stringa = "DO"
                Stringa = FillR(Stringa, 3)
                .TipoTransH1 = Stringa.ToCharArray
            Else
                Stringa = "IN"
                Stringa = FillR(Stringa, 3)
                .TipoTransH1 = Stringa.ToCharArray
            End If
            .CeanPaymH1 = Space(3).ToCharArray
            .Fill3H1 = Space(3).ToCharArray
            .CheckKeyH1 = Space(5).ToCharArray


            AggiungiPagamentoEstero("TPGEH1")
        End With
    End Sub
    Public Sub CaricaTPGEP0(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEP0
            .Fill1P0 = Space(1).ToCharArray
            .TipoRP0 = "P0".ToCharArray
            .NrProgrP0 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            .FormaPagP0 = Space(3).ToCharArray
            Stringa = "14"
            Stringa = FillR(Stringa, 3)
            .OneriToP0 = Stringa.ToCharArray
            ' The CAB is stored as read from the row, without the ToCharArray and padding used for
            ' the other fields.
            .CABAddOneriP0 = rrcdPag!MioCAB
            Stringa = "25"
            Stringa = FillR(Stringa, 3)
            .FCA_1131P0 = (Stringa.ToCharArray)
            .FCA_3055P0 = ("119").ToCharArray
            ' The charge account number is set to 17 characters. Only the last character of MioCin
            ' goes into the one-character CIN field.
            Stringa = rrcdPag!MioCCorrente
            Stringa = FillR(Stringa, 17)
            .CCorrOneriP0 = Stringa.ToCharArray
            .CInOneriP0 = Right(rrcdPag!MioCin, 1).ToCharArray
            .Fill2P0 = Space(75).ToCharArray

            AggiungiPagamentoEstero("TPGEP0")
        End With
    End Sub
    Public Sub CaricaTPGEP1(ByVal NumeroPagamentoDistinta As Integer, ByVal PagInEuro As Boolean)
        With ScritturaPagamentoEstero.TPGEP1
            .Fill1P1 = Space(1).ToCharArray
            .TipoRP1 = "P1".ToCharArray
            Stringa = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            .NrProgrP1 = Stringa.ToCharArray

            Stringa = "9"
            Stringa = FillR(Stringa, 3)
            .MOA_5025P1 = Stringa.ToCharArray
            ' PagInEuro picks the amount and its currency together: ImportoPagamento with IdValuta
            ' when true, ImportoPagamentoVal with IdValutaB when false. Each currency code is the
            ' first 3 characters returned by StringaValuta.
            If PagInEuro Then
                Dim im As Decimal = rrcdPag!ImportoPagamento
                ' CStr follows the current culture, so the decimal separator inside the
                ' 18-character amount field depends on the machine's regional settings.
                Stringa = CStr(im)
                Stringa = FillL(Stringa, 18)
                .ImpPagP1 = Stringa.ToCharArray

                Dim ID As Double = rrcdPag!IdValuta
                Dim CValuta As String = StringaValuta(ID)
                Dim ValutaPag As String = CValuta
                ValutaPag = Left(ValutaPag, 3)
                .CurrPagP1 = ValutaPag.ToCharArray
            Else
                Dim imv As Decimal = rrcdPag!ImportoPagamentoVal
                Stringa = CStr(imv)
                Stringa = FillL(Stringa, 18)
                .ImpPagP1 = Stringa.ToCharArray

                Dim ID As Double = rrcdPag!IdValutaB
                Dim CValuta As String = StringaValuta(ID)
                Dim ValutaPag As String = CValuta
                ValutaPag = Left(ValutaPag, 3)
                .CurrPagP1 = ValutaPag.ToCharArray
            End If
            Dim IdVal As Double = rrcdPag!IdValutaOr
            Dim CValutaOr As String = StringaValuta(IdVal)
            Dim Valuta As String = CValutaOr
            Valuta = Left(Valuta, 3)


            ' When the debit currency IdValuta differs from IdValutaB, CUX is set to "2" and the
            ' debit-account currency code is filled from IdValuta. When the two ids are equal,
            ' both fields are left blank.
            If Not (rrcdPag!IdValuta = rrcdPag!IdValutaB) Then
                Stringa = "2"
                Stringa = FillR(Stringa, 3)
                .CUX_67P1 = Stringa.ToCharArray

                Dim id1 As Double = rrcdPag!IdValuta
                Dim CValutaOR1 As String = StringaValuta(id1)
                Dim ValutaDeb As String = CValutaOR1
                Valuta = Left(ValutaDeb, 3)
                .CurrCCDebitoP1 = Valuta.ToCharArray

            Else
                .CUX_67P1 = Space(3).ToCharArray
                .CurrCCDebitoP1 = Space(3).ToCharArray
            End If
            ' Exchange rate and credit-side currency fields are always written blank; no rate is
            ' computed here.
            .ExchRateP1 = Space(12).ToCharArray
            .CUX_68P1 = Space(3).ToCharArray
            .CurrCCCreditoP1 = Space(3).ToCharArray
            .ExchRateFixP1 = Space(12).ToCharArray
            .Fill2P1 = Space(11).ToCharArray

            ' Only a ContoAnticipi value of exactly 1 gives the "ADC" reference qualifier; any
            ' other value gives three blanks.
            If rrcdPag!ContoAnticipi = 1 Then
                .RFF_1153P1 = "ADC".ToCharArray
            Else
                .RFF_1153P1 = Space(3).ToCharArray

            End If

            .RFF_1154 = Space(35).ToCharArray


            .Fill3P1 = Space(1).ToCharArray

            AggiungiPagamentoEstero("TPGEP1")
        End With
    End Sub
    Public Sub CaricaTPGEPH(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEPH
            .Fill1PH = Space(1).ToCharArray
            .TipoRPH = "PH".ToCharArray
            .NrProgrPH = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            Stringa = ""
            ' Ordering IBAN and BIC are cut to 34 and 11 characters. When IsNt flags the source,
            ' an empty string is padded instead, so the field is still written at full width.
            If Not (IsNt(rrcdPag!MIOIban)) Then
                Stringa = Left(rrcdPag!MIOIban, 34)
            End If
            Stringa = FillR(Stringa, 34)
            .IBANOrdinantePH = Stringa.ToCharArray
            Stringa = ""
            If Not (IsNt(rrcdPag!MIOSwift)) Then
                Stringa = Left(rrcdPag!MIOSwift, 11)
            End If
            Stringa = FillR(Stringa, 11)
            .BICOrdinantePH = Stringa.ToCharArray

            .Fill2PH = Space(5).ToCharArray
            Stringa = ""
            ' Beneficiary IBAN and BIC follow the same cut-then-pad rule as the ordering ones,
            ' with the same widths.
            If Not (IsNt(rrcdPag!Iban)) Then
                Stringa = Left(rrcdPag!Iban, 34)
            End If
            Stringa = FillR(Stringa, 34)
            .IBANBenefPH = Stringa.ToCharArray
            Stringa = ""
            If Not (IsNt(rrcdPag!Swift)) Then
                Stringa = Left(rrcdPag!Swift, 11)
            End If
            Stringa = FillR(Stringa, 11)
            .BICBenefPh = Stringa.ToCharArray


            .Fill3Ph = Space(15).ToCharArray
            AggiungiPagamentoEstero("TPGEPH")
        End With
    End Sub
    Public Sub CaricaTPGEP3(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEP3
            .Fill1P3 = Space(1).ToCharArray
            .TipoRP3 = "P3".ToCharArray
            .NrProgrP3 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            ' The beneficiary bank name and branch are each cut to 35 characters and padded, blank
            ' when IsNt flags them.
            Stringa = "BF"
            Stringa = FillR(Stringa, 3)
            .FII_3035P3 = Stringa.ToCharArray
            Stringa = ""
            If Not (IsNt(rrcdPag!Banca)) Then
                Stringa = Left(rrcdPag!Banca, 35)
            End If
            Stringa = FillR(Stringa, 35)
            .NomeBanP3 = Stringa.ToCharArray
            Stringa = ""
            If Not (IsNt(rrcdPag!Sportello)) Then
                Stringa = Left(rrcdPag!Sportello, 35)
            End If
            Stringa = FillR(Stringa, 35)
            .SedeBancaP3 = Stringa.ToCharArray
            .Fill2P3 = Space(37).ToCharArray
            AggiungiPagamentoEstero("TPGEP3")
        End With
    End Sub
    Public Sub CaricaTPGEP4(ByVal NumeroPagamentoDistinta As Integer)

        With ScritturaPagamentoEstero.TPGEP4
            ' The ordering party's name, street and city come from the first row of datiazienda,
            ' not from rrcdPag. rrcd30 is closed before this sub continues, so CaricaTPGEP9 can
            ' open the same shared recordset again.
            Sql = "select * from datiazienda"
            rrcd30.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim NomeSocBEn As String = Space(30)
            ' The name and street are cut to 35 characters and the city to 32; the Space(30) start
            ' value is always replaced.
            NomeSocBEn = Mid(rrcd30!nome, 1, 35)
            NomeSocBEn = FillR(NomeSocBEn, 35)

            Dim IndirBEn As String = Mid(rrcd30!Via, 1, 35)
            IndirBEn = FillR(IndirBEn, 35)
            Dim PiazzaBen As String = Mid(rrcd30!città, 1, 32)
            PiazzaBen = FillR(PiazzaBen, 32)
            rrcd30.Close()
            .Fill1P4 = Space(1).ToCharArray
            .TipoRP4 = "P4".ToCharArray
            .NrProgrP4 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            Stringa = "OY"
            Stringa = FillR(Stringa, 3)
            .ViaBenP4 = Stringa.ToCharArray

            .NomeSocP4 = NomeSocBEn.ToCharArray
            .IndirOrdP4 = IndirBEn.ToCharArray
            .PiazzaOrdP4 = PiazzaBen.ToCharArray
            ' The SIA code comes from the payment row and is stored as read, without conversion or
            ' padding.
            .SIAOrdP4 = rrcdPag!CodiceSia
            AggiungiPagamentoEstero("TPGEP4")

        End With
    End Sub
    Public Sub CaricaTPGEP5(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEP5
            .Fill1P5 = Space(1).ToCharArray
            .TipoRP5 = "P5".ToCharArray

            .NrProgrP5 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            .ViaBenP5 = "BE ".ToCharArray
            Dim NomeSocBen As String = ""
            ' The beneficiary name, address and city come from the payment row. A DBNull value
            ' becomes an empty string that FillR pads, so the 35/35/32 widths always hold.
            If Not (IsDBNull(rrcdPag!NomeSocietà)) Then
                NomeSocBen = Mid(rrcdPag!NomeSocietà, 1, 35)
            End If

            NomeSocBen = FillR(NomeSocBen, 35)

            Dim IndirBen As String = ""
            If Not (IsDBNull(rrcdPag!Indirizzo)) Then
                IndirBen = Mid(rrcdPag!Indirizzo, 1, 35)
            End If

            IndirBen = FillR(IndirBen, 35)
            Dim PiazzaBen As String = ""
            If Not (IsDBNull(rrcdPag!Città)) Then
                PiazzaBen = Mid(rrcdPag!Città, 1, 32)
            End If

            PiazzaBen = FillR(PiazzaBen, 32)
            .NomeSocBenP5 = NomeSocBen.ToCharArray
            .IndirBenP5 = IndirBen.ToCharArray
            .PiazzaBenP5 = PiazzaBen.ToCharArray

            .SIABenP5 = Space(5).ToCharArray
            AggiungiPagamentoEstero("TPGEP5")
        End With
    End Sub
    Public Sub CaricaTPGEP6Facoltativo(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEP6
            .Fill1P6 = Space(1).ToCharArray
            .TipoRP6 = "P6".ToCharArray

            .NrProgrP6 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            ' Three fixed codes, "BF ", "  1" and "AP ", fill the instruction part. The contact
            ' office is cut to 17 characters and the contact name to 35, both blank when DBNull.
            .INP_3301P6 = "BF ".ToCharArray
            .INP_4403P6 = "  1".ToCharArray
            .INP_4401P6 = "AP ".ToCharArray
            Dim UffReferente As String = ""
            If Not (IsDBNull(rrcdPag!UffReferente)) Then
                UffReferente = Mid(rrcdPag!UffReferente, 1, 17)
            End If

            UffReferente = FillR(UffReferente, 17)
            .CTA_3139P6 = UffReferente.ToCharArray

            Dim NomeReferente As String = ""
            If Not (IsDBNull(rrcdPag!NomeReferente)) Then
                NomeReferente = Mid(rrcdPag!NomeReferente, 1, 35)
            End If
            NomeReferente = FillR(NomeReferente, 35)
            .CTA_3413P6 = NomeReferente.ToCharArray
            .CTA_3412P6 = Space(46).ToCharArray
            AggiungiPagamentoEstero("TPGEP6")
        End With
    End Sub
    Public Sub CaricaTPGEP7OppureP8(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEP7
            .Fill1P7 = Space(1).ToCharArray
            .TipoRP7 = "P7".ToCharArray

            .NrProgrP7 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            ' Only the "PMD" qualifier is set; the three 35-character text lines are always blank.
            .FTX_4451P7 = "PMD".ToCharArray
            .Text1P7 = Space(35).ToCharArray
            .Text2P7 = Space(35).ToCharArray
            .Text3P7 = Space(35).ToCharArray
            .Fill2P7 = Space(2).ToCharArray
            AggiungiPagamentoEstero("TPGEP7")
        End With
    End Sub
    Public Sub CaricaTPGEP8(ByVal NumeroPagamentoDistinta As Integer)
        With ScritturaPagamentoEstero.TPGEP8
            .Fill1P8 = Space(1).ToCharArray
            .TipoRP8 = "P8".ToCharArray

            .NrProgrP8 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
            Dim TipoDoc As String = ""
            ' TipoDocS is cut to 3 characters and left-trimmed. When IsNt flags the result, the
            ' default document type "315" is written instead.
            If Not (IsDBNull(rrcdPag!TipoDocS)) Then
                TipoDoc = LTrim(Left(rrcdPag!TipoDocS, 3))
            End If
            If Not (IsNt(TipoDoc)) Then
                .TipoDoc1P8 = TipoDoc.ToCharArray
            Else
                .TipoDoc1P8 = "315".ToCharArray
            End If


            Dim NumFatt As String = ""
            ' The invoice number is cut to 17 characters, left-trimmed, then padded back to 17.
            If Not (IsDBNull(rrcdPag!MaxNumFatt)) Then
                NumFatt = LTrim(Left(rrcdPag!MaxNumFatt, 17))
            End If
            NumFatt = FillR(NumFatt, 17)
            .NumFatt1P8 = NumFatt.ToCharArray
            .Text2P8 = "171".ToCharArray
            NumFatt = ""
            ' The invoice date is written as year, then month and day zero-filled to two digits.
            ' Year is not zero-filled here, unlike in H1.
            NumFatt = Year(rrcdPag!MaxDataFatt) & FormatIntZero(Month(rrcdPag!MaxDataFatt), 2, "0") & FormatIntZero(Day(rrcdPag!MaxDataFatt), 2, "0") ' formato Text
            .DataDoc1P8 = NumFatt.ToCharArray
            .Fixed1P8 = "102".ToCharArray
            .Fill2P8 = Space(16).ToCharArray
            ' The second document slot keeps its "171" and "102" codes, but its type, number and
            ' date are always blank.
            .TipoDoc2P8 = Space(3).ToCharArray
            .NumFatt2P8 = Space(17).ToCharArray
            .Text3P8 = "171".ToCharArray
            .DataDoc2P8 = Space(8).ToCharArray
            .Fixed2P8 = "102".ToCharArray
            .Fill3P8 = Space(26).ToCharArray
            AggiungiPagamentoEstero("TPGEP8")
        End With
    End Sub
    Public Sub CaricaTPGEP9(ByVal NumeroPagamentoDistinta As Integer)
        ' Any runtime error jumps to L0, which saves the current Sql text through
        ' SalvaInTxtComando and resumes at the statement after the one that failed, so the loop
        ' carries on.
        On Error GoTo L0
        Sql = "Select "
        Sql = Sql & vbCrLf & " DataDocCVS"
        Sql = Sql & vbCrLf & " ,TariffaDog"
        Sql = Sql & vbCrLf & " ,DataDogana"
        Sql = Sql & vbCrLf & " ,BancaCVS"
        Sql = Sql & vbCrLf & " ,CausCVS"
        Sql = Sql & vbCrLf & " ,NumCVS"
        Sql = Sql & vbCrLf & " ,ImpScaricoCVS"
        Sql = Sql & vbCrLf & " ,IndDechiarazione"
        Sql = Sql & vbCrLf & " ,TipoResa"
        Sql = Sql & vbCrLf & " ,SpeseCif"
        Sql = Sql & vbCrLf & " ,PaeseBen"
        Sql = Sql & vbCrLf & " From FornitoriEmettiPagamenti"
        Sql = Sql & vbCrLf & " WHERE "
        ' The row's key values are concatenated straight into the SQL text. The filter keeps rows
        ' of FornitoriEmettiPagamenti for this supplier, project, seat, distinta and original
        ' currency, and only those with Emetti=1.
        Sql = Sql & vbCrLf & " IdFornitore=" & rrcdPag!IdFornitore
        Sql = Sql & vbCrLf & " AND idprogettoRendiconto =" & rrcdPag!idprogettoRendiconto
        Sql = Sql & vbCrLf & " AND IdSedeCompetenza =" & rrcdPag!IdSedeCompetenza
        Sql = Sql & vbCrLf & " AND NumeroDistinta=" & rrcdPag!NumeroDistinta
        Sql = Sql & vbCrLf & " AND IdValutaOr=" & rrcdPag!IdValutaOr
        Sql = Sql & vbCrLf & " AND Emetti=1"

        rrcd30.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockBatchOptimistic)

        ' One P9 record is written for each matching row. When no row matches, the loop body never
        ' runs and no P9 record is added.
        Do While Not rrcd30.EOF

            With ScritturaPagamentoEstero.TPGEP9
                .Fill1P9 = Space(1).ToCharArray
                .TipoRP9 = "P9".ToCharArray

                .NrProgrP9 = FormatIntZero(NumeroPagamentoDistinta, 7, "0").ToCharArray
                .Fixed1P9 = "ZZ".ToCharArray
                .Fixed2P9 = "RA".ToCharArray
                .FTX_4451P9 = "REG".ToCharArray

                Dim Data As String = ""
                ' Both dates are written as CCYYMMDD. A DBNull date leaves an empty string, so
                ' that field gets no characters at all.
                If Not (IsDBNull(rrcd30!DataDocCVS)) Then
                    Data = FormatIntZero(Year(rrcd30!DataDocCVS), 4, "0") & FormatIntZero(Month(rrcd30!DataDocCVS), 2, "0") & FormatIntZero(Day(rrcd30!DataDocCVS), 2, "0")
                End If
                .DataDoc1P9 = Data.ToCharArray
                Data = ""
                If Not (IsDBNull(rrcd30!DataDogana)) Then
                    Data = FormatIntZero(Year(rrcd30!DataDogana), 4, "0") & FormatIntZero(Month(rrcd30!DataDogana), 2, "0") & FormatIntZero(Day(rrcd30!DataDogana), 2, "0")
                End If
                .DataDoganaP9 = Data.ToCharArray

                Dim TariffaDog As String = ""
                ' The customs tariff, CVS number, bank and currency cause are each left-trimmed
                ' and cut to 7, 12, 5 and 5 characters, then padded back to the same width.
                If Not (IsDBNull(rrcd30!TariffaDog)) Then
                    TariffaDog = LTrim(Left(rrcd30!TariffaDog, 7))
                End If
                TariffaDog = FillR(TariffaDog, 7)
                .TariffaDogP9 = TariffaDog.ToCharArray


                Dim NumCVS As String = ""

                If Not (IsDBNull(rrcd30!NumCVS)) Then
                    NumCVS = LTrim(Left(rrcd30!NumCVS, 12))
                End If
                NumCVS = FillR(NumCVS, 12)
                .NumCVSP9 = NumCVS.ToCharArray

                Dim BancaCVS As String = ""

                If Not (IsDBNull(rrcd30!BancaCVS)) Then
                    BancaCVS = LTrim(Left(rrcd30!BancaCVS, 5))
                End If
                BancaCVS = FillR(BancaCVS, 5)
                .BancaCVSP9 = BancaCVS.ToCharArray


                Dim CausValuta As String = ""

                If Not (IsDBNull(rrcd30!CausCVS)) Then
                    CausValuta = LTrim(Left(rrcd30!CausCVS, 5))
                End If
                CausValuta = FillR(CausValuta, 5)
                .CausValutaP9 = CausValuta.ToCharArray


                Dim ImpScarico As String = ""

                If Not (IsDBNull(rrcd30!ImpScaricoCVS)) Then
                    ' The discharge amount is formatted by CStr and passed to FillL for 18
                    ' characters. DBNull gives an empty amount that is padded the same way.
                    ImpScarico = CStr(rrcd30!ImpScaricoCVS)
                End If
                ImpScarico = FillL(ImpScarico, 18)
                .ImpScaricoValP9 = ImpScarico.ToCharArray


                Dim IndDec As String = ""

                If Not (IsDBNull(rrcd30!IndDechiarazione)) Then
                    IndDec = rrcd30!IndDechiarazione
                End If

                ' The declaration flag is normalised: "S", "Y" or "D" become "D", and any other
                ' value, DBNull included, becomes "N".
                If IndDec Like "S" Or IndDec Like "Y" Or IndDec Like "D" Then
                    IndDec = "D"
                Else
                    IndDec = "N"
                End If

                If Not (IsNt(IndDec)) Then
                    .IndDecP9 = IndDec.ToCharArray
                Else
                    .IndDecP9 = Space(1).ToCharArray
                End If


                Dim TipoResa As String = ""
                If Not (IsDBNull(rrcd30!TipoResa)) Then
                    TipoResa = rrcd30!TipoResa
                End If

                If Not (IsNt(TipoResa)) Then
                    .TipoResaP9 = TipoResa.ToCharArray
                Else
                    .TipoResaP9 = Space(1).ToCharArray
                End If


                Dim SpeseCif As String = ""
                If Not (IsDBNull(rrcd30!SpeseCif)) Then
                    SpeseCif = rrcd30!SpeseCif
                End If

                SpeseCif = FillL(SpeseCif, 18)
                .SpeseCifP9 = SpeseCif.ToCharArray

                Dim PaeseBen As String = ""
                If Not (IsDBNull(rrcd30!PaeseBen)) Then
                    PaeseBen = rrcd30!PaeseBen
                End If

                ' The country code is passed through FillL to 3 characters before the IsNt check.
                ' The CIF costs are handled the same way, with FillL to 18.
                PaeseBen = FillL(PaeseBen, 3)
                If Not (IsNt(PaeseBen)) Then
                    .PaeseBenP9 = PaeseBen.ToCharArray
                Else
                    .PaeseBenP9 = Space(3).ToCharArray
                End If
                .Fill2P9 = Space(15).ToCharArray
                AggiungiPagamentoEstero("TPGEP9")
            End With

            ' MoveNext has to run before the next pass so the loop reaches EOF. Close after the
            ' loop frees rrcd30 for its next Open.
            rrcd30.MoveNext()
        Loop

        rrcd30.Close()
        Exit Sub
L0:
        SalvaInTxtComando(Sql)
        Resume Next
    End Sub

    Public Sub CaricaTPGEEFR(ByVal MIOAbi As String, ByVal StringaDistinta As String, ByVal QuantePagamento As Integer, ByVal TotaleDistinta As Decimal, ByVal Data As Date)
        Dim ToText As String
        Dim ToConvert As Double

        With ScritturaPagamentoEstero.TPGEEF
            .Fill1EF = Space(1).ToCharArray
            .TipoREF = "EF".ToCharArray
            .Mittente = F_CodSia.ToCharArray
            ' The receiving ABI comes from the MIOAbi parameter, whereas CaricaTPGE reads MioAbi
            ' from the payment row. The sender is the same F_CodSia.
            .Ricevente = MIOAbi.ToCharArray

            ' The date uses the same DDMMYY layout as the PE record.
            Dim B As String = Day(Data)
            Dim c As String = Month(Data)
            Dim D As String = Year(Data)
            D = Right(D, 2)
            Dim S As String = FormatIntZero(B, 2, "0")
            S = S & FormatIntZero(c, 2, "0")
            S = S & FormatIntZero(D, 2, "0")
            .DataDoc = S.ToCharArray

            .NomeDoc = Left(StringaDistinta, 20).ToCharArray
            .RifEFRH = Space(6).ToCharArray
            .NrDisposizioni = FormatIntZero(QuantePagamento, 7, "0").ToCharArray
            .Fill2EF = Space(12).ToCharArray
            ' The Decimal total goes through Double to text and is then filled to 18 characters
            ' with blanks, not zeros. For example, 1234.5 becomes "1234.5" plus filler, with the
            ' culture's decimal separator.
            ToConvert = TotaleDistinta
            ToText = ToConvert
            .ImportoTotaleEF = FormatIntZero(ToText, 18, " ").ToCharArray

            Dim appoggio As Object
            ' The record count is eight for each payment plus two, so 3 payments give 3 * 8 + 2 =
            ' 26, written with zero filler to 7 digits.
            appoggio = QuantePagamento * 8
            appoggio = appoggio + 2

            ToText = appoggio
            .NrRecord = FormatIntZero(ToText, 7, "0").ToCharArray
            .Fill3EF = Space(25).ToCharArray

            .NonDispEF = Space(6).ToCharArray


            AggiungiPagamentoEstero("TPGEFR")
        End With
    End Sub
End Module
