' Fills module-level record structures (TPGPG, TPG10 to TPG70, TPGEF) field by field, mostly from
' the current row of the shared recordset rrcdPag, and hands each finished record to
' AggiungiPagamento under a name such as "TPG10R". CaricaTIPC builds the opening record, the
' routines taking NumeroPagamentoDistinta build the records of one payment, and CaricaTIEF builds
' the closing record. Call order matters: CaricaTI10 copies TPGPG.RRBD, so CaricaTIPC must run
' before it, and CaricaTIEF copies fields of TPGPG and TPG10, so it must follow both. Text is cut
' with Left or Mid and passed to FillR with the field width, and numbers go through FormatIntZero
' with a width and "0".
Imports ADODB
Module ScritturaPagamenti
    'Module per scrivere in tracciato ri.ba.
    Sub CaricaTI10(ByVal NumeroPagamentoDistinta As Integer, ByVal IdCliente As String)
        Dim Stringa As String
        Dim ImportoPagamento As Decimal
        With TPG10
            .Filler3 = Space(1)
            .R10A = "10"
            .R10B = "000000"
            .R10B = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            .R10C = TPGPG.RRBD
            .R10D = Space(6)
            ' Formats DataValuta as two-digit day, two-digit month and the last two digits of the
            ' four-digit year. For example, day 5 of month 3 gives 0503 followed by the year
            ' digits.
            .R10E = FormatIntZero(Day(rrcdPag.Fields("DataValuta").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("DataValuta").Value), 2, "0") _
            & Right(FormatIntZero(Year(rrcdPag.Fields("DataValuta").Value), 4, "0"), 2)
            .R10F = "48000"
            ' The rounded amount is written back into the rrcdPag field itself, so any later read
            ' of ImportoPagamento in this row sees the two-decimal value.
            rrcdPag.Fields("ImportoPagamento").Value = Math.Round(rrcdPag.Fields("ImportoPagamento").Value, 2)
            ' Scales to cents and truncates with Int. For example, 1234.5 becomes 123450, which is
            ' then passed to FormatIntZero with width 13.
            ImportoPagamento = Int(rrcdPag.Fields("ImportoPagamento").Value * 100)
            Stringa = ImportoPagamento
            .R10G = FormatIntZero(Stringa, 13, "0")
            .R10H = "+"
            .R10I = rrcdPag.Fields("MioAbi").Value
            .R10L = rrcdPag.Fields("MioCab").Value
            .R10M = rrcdPag.Fields("MioCCorrente").Value
            ' The counterpart Abi and Cab are passed to FormatIntZero with width 5, while the own
            ' MioAbi, MioCab and MioCCorrente above are copied as stored.
            .R10N = FormatIntZero(rrcdPag.Fields("Abi").Value, 5, "0")
            .R10O = FormatIntZero(rrcdPag.Fields("Cab").Value, 5, "0")
            ' From here to the end of the routine, any runtime error is skipped and execution
            ' continues with the next statement, so AggiungiPagamento is still reached.
            On Error Resume Next
            .R10P = Space(12)
            .R10T = rrcdPag.Fields("CodiceSia").Value
            .R10U = "0"
            ' R10U stays "0" unless IsNt returns true for CodiceSia, in which case it becomes "4".
            If IsNt(rrcdPag.Fields("CodiceSia").Value) Then
                .R10U = "4"
            End If
            ' IdCliente is passed to FormatIntZero with width 16 and "0" as filler.
            .R10Q = FormatIntZero(IdCliente, 16, "0")
            .R10S = Space(6)
            .R10R = "E"
            AggiungiPagamento("TPG10R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 16 record, carrying the own IBAN from MioIban.
    ''' </summary>
    Sub CaricaTi16(ByVal NumeroPagamentoDistinta As Integer)
        Dim rrRicb As New ADODB.Recordset
        With TPG16
            .R16A = Space(1)
            .R16B = "16"
            .R16C = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            ' Left keeps at most 27 characters, and the value is not passed through FillR, unlike
            ' R17E in CaricaTi17.
            .R16E = Left(rrcdPag.Fields("MioIban").Value, 27)
            .R16L = Space(83)
            AggiungiPagamento("TPG16R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 17 record with the counterpart IBAN, cut to 27 characters and passed to
    ''' FillR with width 27.
    ''' </summary>
    Sub CaricaTi17(ByVal NumeroPagamentoDistinta As Integer)
        With TPG17
            .R17A = Space(1)
            .R17B = "17"
            .R17C = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            Dim Stringa As String = Space(27)
            Stringa = Left(rrcdPag.Fields("IBAN").Value, 27)
            Stringa = FillR(Stringa, 27)
            .R17E = Stringa
            .R17K = Space(83)
            AggiungiPagamento("TPG17R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 20 record from the company data table rather than from rrcdPag.
    ''' </summary>
    Sub CaricaTI20(ByVal NumeroPagamentoDistinta As Integer)
        With TPG20
            .R20A = Space(1)
            .R20B = "20"
            .R20C = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            .R20D = Space(30)
            .R20E = Space(30)
            .R20F = Space(30)
            .R20G = Space(16)
            sql = "select * from datiazienda"
            ' Opens the shared rrcd30 on datiazienda and reads only the row it lands on. It is
            ' closed again before AggiungiPagamento, so a later call can open it once more.
            rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim Stringa As String = Space(30)
            Stringa = Mid(rrcd30.Fields("nome").Value, 1, 30)
            Stringa = FillR(Stringa, 30)
            .R20D = Stringa
            Stringa = Mid(rrcd30.Fields("Via").Value, 1, 30)
            Stringa = FillR(Stringa, 30)
            .R20E = Stringa
            Stringa = Space(30)
            ' città and Codicefiscale keep blanks of their field width when the column is DBNull,
            ' whereas nome and Via are read as they are.
            If Not IsDBNull(rrcd30.Fields("città").Value) Then
                Stringa = Mid(rrcd30.Fields("città").Value, 1, 30)
            End If
            Stringa = FillR(Stringa, 30)
            .R20F = LSet(Stringa, 30)
            Stringa = Space(16)
            If Not IsDBNull(rrcd30.Fields("Codicefiscale").Value) Then
                Stringa = Mid(rrcd30.Fields("Codicefiscale").Value, 1, 16)
            End If
            Stringa = FillR(Stringa, 16)
            .R20G = LSet(Stringa, 16)
            Stringa = ""
            Stringa = FillR(Stringa, 4)
            .R20H = Space(4)
            rrcd30.Close()
            AggiungiPagamento("TPG20R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 30 record with the holder name and a fiscal identifier taken from rrcdPag.
    ''' </summary>
    Sub CaricaTI30(ByVal NumeroPagamentoDistinta As Integer)
        With TPG30
            Dim Stringa As String
            .R30A = Space(1)
            .R30B = "30"
            .R30C = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            .R30D = Space(30)
            .R30E = Space(30)
            .R30F = Space(30)
            Stringa = Space(30)
            Dim Appoggio As String = rrcdPag.Fields("Intestatario").Value
            Stringa = Left(Appoggio, 30)
            Stringa = FillR(Stringa, 30)
            .R30D = Stringa
            ' The holder name is split across two 30-character fields and anything past character
            ' 60 is dropped. For example, a 45-character name puts characters 1 to 30 in R30D and
            ' characters 31 to 45, passed to FillR with width 30, in R30E.
            Stringa = Mid(Appoggio, 31, 30)
            Stringa = FillR(Stringa, 30)
            .R30E = Stringa
            Stringa = ""
            .R30F = FillR(Stringa, 30)
            Dim CodiceFiscale As String = ""
            Dim Piva As String = ""
            ' DBNull columns become empty strings here, so the tests below only see strings.
            If Not IsDBNull(rrcdPag.Fields("Codicefiscale").Value) Then CodiceFiscale = rrcdPag.Fields("Codicefiscale").Value
            If Not IsDBNull(rrcdPag.Fields("PartitaIva").Value) Then Piva = rrcdPag.Fields("PartitaIva").Value
            .R30G = Space(16)
            ' The fiscal code is used when IsNt returns false for it, and it is cut to 16
            ' characters. Otherwise the partita IVA is passed whole to FillR with width 16.
            If Not IsNt(CodiceFiscale) Then
                Stringa = Left(CodiceFiscale, 16)
                Stringa = FillR(Stringa, 16)
                .R30G = Stringa
            Else
                If Not IsDBNull(Piva) Then
                    Stringa = Piva
                    Stringa = FillR(Stringa, 16)
                    .R30G = Stringa
                Else
                    Stringa = FillR("", 16)
                    .R30G = Stringa
                End If
            End If

            .R30H = Space(4)
            AggiungiPagamento("TPG30R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 40 record with address, CAP, city and bank name. With On Error Resume Next,
    ''' an error on any line is skipped and the record is still added.
    ''' </summary>
    Sub CaricaTI40(ByVal NumeroPagamentoDistinta As Integer)
        On Error Resume Next
        With TPG40
            Dim Indirizzo As String = ""
            Dim Cap As String = ""
            Dim Citta As String = ""
            Dim Banca As String = ""
            Dim iban As String = ""
            Dim Stringa As String
            .Filler8 = Space(1)
            .R40A = "40"
            .R40B = FormatIntZero(NumeroPagamentoDistinta, 7, "0")

            Stringa = Space(30)
            ' Each DBNull column is left as an empty string before Left and FillR, so the field
            ' width comes from FillR alone.
            If Not IsDBNull(rrcdPag.Fields("Indirizzo").Value) Then
                Indirizzo = rrcdPag.Fields("Indirizzo").Value
            End If
            Stringa = Left(Indirizzo, 30)
            Stringa = FillR(Stringa, 30)
            .R40C = Stringa

            If Not IsDBNull(rrcdPag.Fields("CAP").Value) Then
                Cap = rrcdPag.Fields("CAP").Value
            End If
            Stringa = Left(Cap, 5)
            Stringa = FillR(Stringa, 5)
            .R40D = Stringa

            If Not IsDBNull(rrcdPag.Fields("Città").Value) Then
                Citta = rrcdPag.Fields("Città").Value
            End If
            Banca = Left(Banca, 17) + " " + rrcdPag.Fields("iban").Value

            Stringa = Left(Citta, 25)
            Stringa = FillR(Stringa, 25)
            .R40E = Stringa

            Banca = ""
            If Not IsDBNull(rrcdPag.Fields("Banca").Value) Then
                Banca = rrcdPag.Fields("Banca").Value
            End If
            ' R40F is built from a five-character prefix (a single space passed to FillR with
            ' width 5), then up to 45 characters of the bank name, then FillR to 50. For example,
            ' a 12-character bank name gives 5 + 12 characters before filling.
            Stringa = " "
            Stringa = FillR(Stringa, 5)
            Stringa = Stringa + Left(Banca, 45)
            Stringa = FillR(Stringa, 50)
            .R40F = Stringa

            AggiungiPagamento("TPG40R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 50 record, spreading the invoice number over two 30-character fields.
    ''' </summary>
    Sub CaricaTI50(ByVal NumeroPagamentoDistinta As Integer, ByVal NumeroFattura As String)
        On Error Resume Next
        With TPG50
            .filler10 = Space(1)
            .R50A = "50"
            .R50B = FormatIntZero(NumeroPagamentoDistinta, 7, "0")

            ' The trimmed invoice number is kept in the shared field ApriDbSede.Stringa. Since Len
            ' of the untrimmed value is at least the trimmed length, Left keeps the whole trimmed
            ' string.
            ApriDbSede.Stringa = Left(Trim(NumeroFattura), Len(NumeroFattura))
            Dim Stringa As String
            ' Up to 30 characters go into R50C alone, and 31 to 60 are split between R50C and
            ' R50D. For example, 45 characters leave characters 31 to 45 in R50D.
            If Len(ApriDbSede.Stringa) < 31 Then
                Stringa = Left(ApriDbSede.Stringa, 30)
                Stringa = FillR(Stringa, 30)
                .R50C = Stringa
                .R50D = Space(30)
                .R50E = Space(40)
            Else
                If Len(ApriDbSede.Stringa) < 61 And Len(ApriDbSede.Stringa) > 30 Then
                    Stringa = Left(ApriDbSede.Stringa, 30)
                    Stringa = FillR(Stringa, 30)
                    .R50C = Stringa
                    Stringa = Mid(ApriDbSede.Stringa, 30 + 1, 60)
                    Stringa = FillR(Stringa, 30)
                    .R50D = Stringa
                    .R50E = Space(40)
                Else
                    ' A number longer than 60 characters leaves R50C and R50D as FillR output of
                    ' an empty string, and R50E likewise at width 40.
                    On Error Resume Next
                    Stringa = ""
                    Stringa = FillR(Stringa, 30)
                    .R50C = Stringa
                    .R50D = Stringa
                    Stringa = ""
                    Stringa = FillR(Stringa, 40)
                    .R50E = Stringa
                End If
            End If
            Stringa = ""
            Stringa = FillR(Stringa, 10)
            .R50F = Stringa
            AggiungiPagamento("TPG50R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 60 record. R60C holds the same payment number as R60B, but at width 10, and
    ''' Firma is cut to 20 characters by Mid.
    ''' </summary>
    Sub CaricaTI60(ByVal NumeroPagamentoDistinta As Integer, ByVal Firma As String, ByVal DataFattura As Date, ByVal NumeroFattura As String)
        With TPG60
            .Filler12 = Space(1)
            .R60A = "60"
            .R60B = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            .R60C = FormatIntZero(NumeroPagamentoDistinta, 10, "0")
            .R60D = Mid(Firma, 1, 20)
            .R60E = Space(15)
            .Filler13 = Space(34)
            AggiungiPagamento("TPG60R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the type 70 record, carrying IdFornitore from rrcdPag.
    ''' </summary>
    Sub CaricaTI70(ByVal NumeroPagamentoDistinta As Integer)
        With TPG70
            .filler14 = Space(1)
            .R70A = "70"
            .R70B = FormatIntZero(NumeroPagamentoDistinta, 7, "0")
            Dim Stringa As String = ""
            Stringa = FillR(Stringa, 15)
            .filler15 = Stringa
            Stringa = FillR(Stringa, 44)
            .filler20 = Stringa
            .R70C = Space(1)
            Stringa = ""
            Stringa = rrcdPag.Fields("IdFornitore").Value
            ' IdFornitore goes through FillL with width 30; it is the only field in this module
            ' passed to FillL rather than FillR.
            Stringa = FillL(Stringa, 30)
            .IdBen21 = Stringa
            Stringa = ""
            Stringa = FillR(Stringa, 20)
            .filler21 = Stringa
            AggiungiPagamento("TPG70R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the opening record. It must run before CaricaTI10 and CaricaTIEF, which copy RRBD,
    ''' and before CaricaTIEF, which copies RRBB.
    ''' </summary>
    Sub CaricaTIPC(ByVal Data As Date, ByVal StringaDistinta As String)
        With TPGPG
            .filler1 = Space(1)
            .RRBA = "PC"
            .RRBB = rrcdPag.Fields("CodiceSia").Value
            Dim Stringa As String = rrcdPag.Fields("MioAbi").Value
            .RRBC = FormatIntZero(Stringa, 5, "0")
            Dim Ggm, Mese, Anno As String
            ' The date is built as two-digit day, month and year, the year first cut to its last
            ' two characters, and stored in RRBD for the later records.
            Ggm = Day(Data)
            Mese = Month(Data)
            Anno = Year(Data)
            Anno = Right(Anno, 2)
            Dim Appoggio As String
            Appoggio = FormatIntZero(Ggm, 2, "0")
            Appoggio = Appoggio + FormatIntZero(Mese, 2, "0")
            Appoggio = Appoggio + FormatIntZero(Anno, 2, "0")
            .RRBD = Appoggio
            .RRBE = Space(20)
            ' Keeps the first 20 characters of StringaDistinta; CaricaTIEF applies the same cut
            ' for REFE.
            .RRBE = Mid(StringaDistinta, 1, 20)
            .RRBF = Space(6)
            .Filler2 = Space(59)
            .RRBF1 = "I"
            .RRBF2 = "$"
            ' RRBH copies MioAbi as stored, while RRBC above is that value passed to FormatIntZero
            ' with width 5.
            .RRBH = rrcdPag.Fields("MioAbi").Value
            .Filler91 = Space(2)
            .RRBG = "E"
            .Fil3 = Space(6)
            AggiungiPagamento("TPGPGR")
        End With

    End Sub
    Sub AggiornaTIRB()
        With TPGPG
        End With
    End Sub
    ''' <summary>
    ''' Builds the closing record. Because it reads TPGPG.RRBB, TPGPG.RRBD and TPG10.R10I, it must
    ''' be called after CaricaTIPC and CaricaTI10.
    ''' </summary>
    Sub CaricaTIEF(ByVal StringaDistinta As String, ByVal QuantePagamento As Integer, ByVal TotaleDistinta As Decimal)
        With TPGEF
            .filler16 = Space(1)
            .REFA = "EF"
            .REFB = TPGPG.RRBB
            .REFC = TPG10.R10I
            .REFD = TPGPG.RRBD
            .REFE = Space(20)
            .REFE = Mid(StringaDistinta, 1, 20)
            .filler17 = Space(6)
            .REFF = FormatIntZero(QuantePagamento, 7, "0")
            .REFG = CStr(0).ToCharArray
            Dim Appoggio As Double
            Dim Stringa As String
            ' The total is scaled to cents and truncated by Int. For example, 1234.56 becomes
            ' 123456, which is passed to FormatIntZero with width 15.
            Appoggio = Int(TotaleDistinta * 100)
            Stringa = Appoggio
            .REFG = "000000000000000"
            .REFH = FormatIntZero(Stringa, 15, "0")
            Stringa = ""
            Dim Appoggio1
            ' REFI is QuantePagamento times 8 plus 2. For example, 3 gives 26, which is passed to
            ' FormatIntZero with width 7.
            Appoggio1 = QuantePagamento * 8
            Appoggio1 = Appoggio1 + 2
            Stringa = Appoggio1
            .REFI = FormatIntZero(Stringa, 7, "0")
            .filler18 = Space(24)
            .REFJ = "E"
            .filler19 = Space(6)
            AggiungiPagamento("TPGEFR")
        End With
    End Sub
End Module
