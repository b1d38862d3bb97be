' Loads an electronic invoice, already parsed into the C_ fields and per-line arrays, into the
' FE_Temp table for this NomePc and onto the form's controls, and cleans raw invoice text.
' SalvaRighe resolves the contact, currency and state ids, then writes one row per invoice line.
' Row 1 also carries the header, payment and withholding data. A second pass lays the VAT
' summaries onto rows in Id order, and SQL steps then tidy descriptions and reconcile VAT rounding
' per rate. PulisciTestoXML filters the FatturaEl_ text rows and always hands over to
' SpezzaTestoXML, which splits a single text row at tag boundaries.
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

#Region "SalvaRiga"
    Private Sub SalvaRighe()
        ' Until the contact lookups, any error jumps to Esci, which closes the recordsets through
        ' Close_rrcd and calls RiletturaXML instead of finishing the import.
        On Error GoTo Esci
        C_Valuta = CaricaLikeStr("Valute", "ID", "Descrizione", C_ISOVal)

        C_DataTransazione = C_Data
        DataDoc.Text = C_Data

        Data.Text = C_Data
        Data_report.Text = C_Data
        ' Errors in the three contact lookups are ignored, so a failed lookup leaves C_Contatto
        ' unchanged and the next fallback is tried.
        On Error Resume Next
        ' Contact is searched first by PartitaIva with C_Codice, then by Codicefiscale, then by
        ' company name, and each step runs only while IsNt still holds for C_Contatto.
        If IsNt(C_Contatto) Then
            Stringa = C_Codice
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "PartitaIva", Stringa)
        End If

        If IsNt(C_Contatto) Then
            Stringa = C_CodiceFiscale
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "Codicefiscale", Stringa)
        End If

        C_NomeCognome = ""
        If Not IsNt(C_cognome) Then C_NomeCognome = C_cognome
        ' Surname comes first; for cognome "Rossi" and nome "Mario" the result is "Rossi Mario",
        ' and with no surname it starts with a space.
        If Not IsNt(C_Nome) Then C_NomeCognome = C_NomeCognome & " " & C_Nome
        If Not IsNt(C_NomeCognome) Then
            ' The composed name replaces C_NomeSocietà only when the invoice gave no company name.
            If Not IsNt(C_NomeSocietà) Then
            Else
                C_NomeSocietà = C_NomeCognome
            End If

        End If
        If IsNt(C_Contatto) Then
            Stringa = Apostrofo(C_NomeSocietà)
            C_Contatto = CaricaLikeStr("Contatti", "IdContatto", "NomeSocietà", Stringa)
        End If

        On Error GoTo Esci

        If Not IsNt(C_Contatto) Then
            Me.DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            ' The two account ids are read only for a found contact; otherwise the fields keep
            ' whatever value they already held.
            C_ContoIrpef = LeggiTabellaBustePaga.FF_Irpef(C_Contatto)
            C_ContoCassa = LeggiTabellaBustePaga.FF_InpsP(C_Contatto)
        End If

        ' Apostrophes are doubled for the SQL literal; the state is the lowest IdStato whose
        ' IdNazionaleStato starts with C_Nazione, or 0 when none matches.
        rrcd0.Open("SELECT * From Stati where IdNazionaleStato like '" & Replace(C_Nazione, "'", "''") & "%' order by IdStato", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If rrcd0.EOF = False Then
            C_StatoAn = rrcd0!idstato

        Else
            C_StatoAn = 0
        End If
        rrcd0.Close()


        TFatt.Text = FormatNumber(C_ImportoTotaleDocumento, 2)


        ' The table name ends with NomePc, so each NomePc value gets its own staging table.
        sql = "SELECT * FROM  FE_Temp" & NomePc


        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        ' F is the number of invoice lines; Id is set to the line index so the Id-ordered second
        ' pass can match row i with VAT summary i.
        For i = 1 To F

            rrcd1.AddNew()

            rrcd1.Fields("Id").Value = i

            '----------------------------RECORD 1 ----------------------------------
            If i = 1 Then

                rrcd1.Fields("IdPaese").Value = C_IdPaese
                rrcd1.Fields("IdCodice").Value = C_Codice
                rrcd1.Fields("FormatoTrasmissione").Value = C_FormatoTrasmissione
                rrcd1.Fields("CodiceDestinatario").Value = C_CodiceDestinatario
                rrcd1.Fields("PartitaIva").Value = C_Codice
                rrcd1.Fields("CodiceFiscale").Value = C_CodiceFiscale
                rrcd1.Fields("NomeSocietà").Value = C_NomeSocietà
                rrcd1.Fields("Indirizzo").Value = C_Indirizzo
                rrcd1.Fields("CAP").Value = C_CAP
                rrcd1.Fields("Città").Value = C_Città
                rrcd1.Fields("StatoOProvincia").Value = C_StatoOProvincia
                rrcd1.Fields("Nazione").Value = C_Nazione
                rrcd1.Fields("IdPaesePIVA").Value = C_IdPaese1
                rrcd1.Fields("IdParIvaC").Value = C_IdParIvaC
                rrcd1.Fields("TipoDocumento").Value = C_TipoDocumento
                rrcd1.Fields("ISOVal").Value = C_ISOVal
                rrcd1.Fields("Data").Value = C_Data
                rrcd1.Fields("Numero").Value = C_Numero
                rrcd1.Fields("ImportoTotaleDocumento").Value = C_ImportoTotaleDocumento
                rrcd1.Fields("Causale").Value = C_Causale
                Stringa = i
                rrcd1.Fields("NumeroLinea").Value = C_NumeroLinea(i)
                rrcd1.Fields("Descrizione").Value = C_Descrizione(i)

                rrcd1.Fields("Quantita").Value = C_Quantita(i)
                rrcd1.Fields("PrezzoUnitario").Value = C_PrezzoUnitario(i)
                rrcd1.Fields("PrezzoTotale").Value = C_PrezzoTotale(i)
                rrcd1.Fields("AliquotaIVA").Value = C_AliquotaIVA(i)
                ' Math.Round without a mode rounds midpoints to even, e.g. 100.55 at 22 gives
                ' 22.121 and so 22.12; summing these per-line amounts can miss the summary Imposta
                ' by cents, which the reconciliation at the end corrects.
                rrcd1.Fields("QuotaIVA").Value = Math.Round(C_PrezzoTotale(i) * C_AliquotaIVA(i) / 100, 2)

                ' Row 1 gets the first VAT summary here; the second pass below writes the
                ' summaries again, row by row.
                rrcd1.Fields("AliquotaIVAT").Value = C_AliquotaIVA(1)

                ' A DBNull summary amount is turned into 0 in the array itself before it is
                ' stored.
                If IsDBNull(C_ImponibileImporto(1)) Then C_ImponibileImporto(1) = 0
                Stringa = C_ImponibileImporto(1)
                rrcd1.Fields("ImponibileImporto").Value = C_ImponibileImporto(1)
                If IsDBNull(C_Imposta(1)) Then C_Imposta(1) = 0
                rrcd1.Fields("Imposta").Value = C_Imposta(1)
                rrcd1.Fields("EsigibilitaIVA").Value = C_EsigibilitaIVA(i)
                rrcd1.Fields("RiferimentoNormativo").Value = C_RiferimentoNormativo(i)

                rrcd1.Fields("CondizioniPagamento").Value = C_CondizioniPagamento

                rrcd1.Fields("ModalitaPagamento").Value = C_ModalitaPagamento
                rrcd1.Fields("DataScadenzaPagamento").Value = C_DataScadenzaPagamento

                rrcd1.Fields("ImportoPagamento").Value = C_ImportoPagamento
                rrcd1.Fields("IBAN").Value = C_IBAN
                ' Payment days are the calendar days from invoice date to due date, e.g. 1 March
                ' to 31 March gives 30; a due date on or before the invoice date shows 0.
                Dim Giorni As Integer = CInt(DateDiff(DateInterval.Day, C_Data, C_DataScadenzaPagamento))
                If Giorni > 0 Then
                    GG.Text = Giorni
                    GG1.Text = Giorni
                Else
                    GG.Text = "0"
                    GG1.Text = "0"
                End If
                rrcd1.Fields("DataTransazione").Value = CStr(C_Data)
                rrcd1.Fields("DataReport").Value = CStr(C_Data)
                rrcd1.Fields("NumeroTransazione").Value = 0
                rrcd1.Fields("IdSede").Value = 0
                ' Only row 1 carries the contact; rows 2 to F store IdContatto 0.
                rrcd1.Fields("IdContatto").Value = C_Contatto
                rrcd1.Fields("IdValuta").Value = C_Valuta
                rrcd1.Fields("IdProgettoRendiconto").Value = 0
                rrcd1.Fields("IdProgetto").Value = 0
                rrcd1.Fields("IdConto").Value = 0
                rrcd1.Fields("IdContoIva").Value = 0
                rrcd1.Fields("IdTraiva").Value = 0

                Nomesocietà.Text = C_NomeSocietà
                Intestatario.Text = C_NomeSocietà
                On Error Resume Next
                ' Errors are ignored from here, so a missing payment condition or empty lookup
                ' leaves the payment controls as they are.
                If Not IsNt(C_Contatto) Then
                    C_Pagamento = CaricaValore("Contatti", "IDPagamento", "Idcontatto", C_Contatto)
                End If
                If Not IsNt(C_Pagamento) Then
                    DataPagamto.Text = CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
                End If
                ConPag.Text = DataPagamto.Text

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

                    ' The IBAN is split only when Cin is empty, so values already on the form are
                    ' kept. The pieces are characters 3 to 5, 6 to 10, 11 to 15, and everything
                    ' after the 15th.
                    If IsNt(Cin.Text) Then
                        Cin.Text = Mid(C_IBAN, 3, 3)
                        Abi.Text = Mid(C_IBAN, 6, 5)
                        Cab.Text = Mid(C_IBAN, 11, 5)
                        C_Corrente.Text = Microsoft.VisualBasic.Right(C_IBAN, Len(C_IBAN) - 15)
                    End If

                End If

                ' Withholding and pension-fund fields run under Resume Next, so each failing
                ' assignment is skipped and the rest are still written.
                On Error Resume Next
                rrcd1("RitFisc").Value = C_RitFisc
                RitFisc.Text = FormatNumber(C_RitFisc, 2)
                rrcd1("AlRitFisc").Value = C_AliqRF

                rrcd1("CausaleRF").Value = C_CausRF

                rrcd1("TipoCassa").Value = C_TipoCassa

                rrcd1("AlCassa").Value = C_AlCassa

                rrcd1("ImportoCassa").Value = C_ImportoCassa

                rrcd1("ImponibileCassa").Value = C_ImponibileCassa

                rrcd1("AliquotaIVACassa").Value = C_AliquotaIVACassa

                rrcd1("RitCassa").Value = C_RitCassa
                ' RitCassa shows C_ImportoCassa, while the RitCassa column gets C_RitCassa.
                RitCassa.Text = FormatNumber(C_ImportoCassa, 2)

                rrcd1("IdContoRF").Value = C_ContoIrpef
                rrcd1("IdContoCassa").Value = C_ContoCassa
                On Error GoTo Esci


                '----------------------------RECORD 2 AL n ----------------------
            Else
                rrcd1("Numero").Value = C_Numero
                rrcd1("NumeroLinea").Value = C_NumeroLinea(i)
                rrcd1("Descrizione").Value = C_Descrizione(i)
                rrcd1("Quantita").Value = C_Quantita(i)

                If IsDBNull(C_PrezzoUnitario(i)) Then C_PrezzoUnitario(i) = 0
                rrcd1("PrezzoUnitario").Value = C_PrezzoUnitario(i)

                If IsDBNull(C_PrezzoTotale(i)) Then C_PrezzoTotale(i) = 0
                rrcd1("PrezzoTotale").Value = C_PrezzoTotale(i)


                If IsDBNull(C_AliquotaIVA(i)) Then C_AliquotaIVA(i) = 0
                rrcd1("AliquotaIVA").Value = C_AliquotaIVA(i)

                rrcd1("QuotaIVA").Value = Math.Round(C_PrezzoTotale(i) * C_AliquotaIVA(i) / 100, 2)

                ' ImpRF is written only when the array reaches index i and holds a value, so rows
                ' beyond its upper bound keep the column untouched.
                If i <= UBound(C_ImpRF) AndAlso Not IsDBNull(C_ImpRF(i)) Then rrcd1("ImpRF").Value = C_ImpRF(i)

                rrcd1.Fields("DataTransazione").Value = CStr(C_Data)
                rrcd1.Fields("NumeroTransazione").Value = 0
                rrcd1.Fields("IdSede").Value = 0
                rrcd1.Fields("IdContatto").Value = 0
                rrcd1.Fields("IdValuta").Value = C_Valuta
                rrcd1.Fields("IdProgettoRendiconto").Value = 0
                rrcd1.Fields("IdProgetto").Value = 0
                rrcd1.Fields("IdConto").Value = 0
                rrcd1.Fields("IdContoIva").Value = 0
                rrcd1.Fields("IdTraiva").Value = 0
            End If
            rrcd1.Update()


        Next i


        rrcd1.Close()

        sql = "SELECT * FROM  FE_Temp" & NomePc & " ORDER BY ID"
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        ' FI is the number of VAT summaries; summary i goes onto the i-th row by Id, overwriting
        ' what row 1 got in the first pass.
        For i = 1 To FI
            If i <= FI Then
                rrcd1.Fields("AliquotaIVAT").Value = C_AliquotaIVAP(i)
                rrcd1.Fields("ImponibileImporto").Value = C_ImponibileImporto(i)
                rrcd1.Fields("Imposta").Value = C_Imposta(i)

                rrcd1.Fields("EsigibilitaIVA").Value = C_EsigibilitaIVA(i)
                rrcd1.Fields("RiferimentoNormativo").Value = C_RiferimentoNormativo(i)
            End If
            rrcd1.Update()
            rrcd1.MoveNext()
        Next i
        rrcd1.Close()


        ' Line rows without a description are removed; row 1 is kept whatever its description,
        ' since it holds the header.
        sql = "DELETE FROM  FE_Temp" & NomePc & vbCrLf &
         "     WHERE Id > 1 and Descrizione Is NULL"

        cn.Execute(sql)

        ' T-SQL IF: an empty row-1 description is filled with the greatest non-null description
        ' among rows whose PrezzoTotale plus QuotaIVA is not zero.
        sql = "IF (SELECT  Descrizione FROM FE_Temp" & NomePc & " where id = 1)" & vbCrLf &
        "      Is NULL UPDATE FE_Temp" & NomePc & " SET Descrizione =" & vbCrLf &
      "      (SELECT  MAX(Descrizione) FROM FE_Temp" & NomePc & " where Not Descrizione Is null AND NOT (PrezzoTotale+QuotaIVA) =0)  where id = 1"
        cn.Execute(sql)


        ' One row per positive rate where the summed line VAT differs from the Imposta of the
        ' summary row with that rate; a rate with no summary row gives NULL in the comparison and
        ' is left out.
        sql = " SELECT  AliquotaIVA, SUM(QuotaIVA) AS QuotaIva," & vbCrLf &
                "          (SELECT        Imposta" & vbCrLf &
                "            FROM            FE_Temp" & NomePc & " AS F1" & vbCrLf &
                "            WHERE        (AliquotaIVAT = F.AliquotaIVA)) AS QuotaIvaT" & vbCrLf &
                " FROM            FE_Temp" & NomePc & " AS F" & vbCrLf &
                " GROUP BY AliquotaIVA" & vbCrLf &
                " HAVING        (AliquotaIVA > 0) AND (NOT" & vbCrLf &
                "          ((SELECT        Imposta" & vbCrLf &
                "              FROM            FE_Temp" & NomePc & " AS F1" & vbCrLf &
                "              WHERE        (AliquotaIVAT = F.AliquotaIVA)) = SUM(QuotaIVA)))"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        Do Until rrcd0.EOF
            sql = " SELECT AliquotaIVA, QuotaIVA FROM   FE_Temp" & NomePc
            Dim AliquotaTesto As String = rrcd0!AliquotaIVA
            ' The rate is turned into an SQL literal with a dot, so "22,5" becomes 22.5 in the
            ' WHERE clause.
            AliquotaTesto = Replace(AliquotaTesto, ",", ".")
            sql = sql & vbCrLf &
                " WHERE   AliquotaIVA =" & AliquotaTesto & vbCrLf &
                " Order BY QuotaIva Desc"
            ' Example: lines at 22 with 2.20 and 2.20 sum to 4.40 against an Imposta of 4.41, so
            ' 0.01 is added to the first row opened, the one with the largest QuotaIVA.
            Dim Differenza As Decimal = rrcd0!QuotaIVAT - rrcd0!QuotaIVA
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

            rrcd1.Fields("QuotaIVA").Value = rrcd1.Fields("QuotaIVA").Value + Differenza
            rrcd1.Update()
            rrcd1.Close()
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        NrFatturaV.Text = C_Numero
        RidimensionaDettaglio()
        Exit Sub


Esci:
        ' Reached only by an error after On Error GoTo Esci; the successful path leaves at Exit
        ' Sub above.
        Call Close_rrcd()

        RiletturaXML()

    End Sub

#End Region
#Region "Gestione Testo XML"
    Private Sub PulisciTestoXML()

        On Error GoTo Errore
        rrcd1.Open("SELECT * FROM FatturaEl_" & NomePc & " WHERE Not Testo is NULL", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        ' Allow-list of kept characters: each character is compared in lower case, so upper-case
        ' letters survive while anything absent from the list, such as line breaks, tabs or
        ' apostrophes, is dropped.
        Stringa = "1234567890ìabcdefghijklmnopqrstuvwxyz<>,  .;:-_ùàòç°§+*[]èé^?=)(/&%$£!|\@" & Chr(34)

        Do Until rrcd1.EOF
            Dim TestoOriginale As String = rrcd1("testo").Value
            Dim TestoPulito As String = ""

            For i = 1 To Len(TestoOriginale)
                Dim Carattere As String = Mid(TestoOriginale, i, 1)

                Dim Posizione = InStr(1, Stringa, LCase(Carattere))
                ' InStr returns 0 when the character is not in the list, so only found characters
                ' are appended.
                If Posizione Then TestoPulito = TestoPulito & Carattere
            Next
            rrcd1("testo").Value = TestoPulito
            rrcd1.Update()
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        ' Splitting runs after every cleaning pass, on the cleaned text.
        SpezzaTestoXML()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so one bad row shows
        ' a message and does not stop the loop.
        Resume Next
    End Sub
    Private Sub SpezzaTestoXML()
        On Error GoTo Errore
        rrcd1.Open("SELECT * FROM FatturaEl_" & NomePc & " WHERE Not Testo is NULL", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        'Se i record non sono uno solo non occorre spezzare il testo
        If rrcd1.RecordCount <> 1 Then
            rrcd1.Close()
            Exit Sub
        End If
        Do Until rrcd1.EOF
            Dim TestoOriginale As String = rrcd1("testo").Value
            Dim TestoRiga As String = ""

            For i = 1 To Len(TestoOriginale)
                Dim Carattere As String = Mid(TestoOriginale, i, 1)
                TestoRiga = TestoRiga & Carattere
                If Carattere = ">" Then
                    ' The search starts at the ">" itself, so the first "<" it finds is the next
                    ' one; a split happens only when that "<" comes right after.
                    Dim Posizione = InStr(i, TestoOriginale, "<")
                    If Posizione = i + 1 Then
                        ' Example: "<a><b>x</b>" gives the current row "<a>" here and a new row
                        ' later holding "<b>x</b>", because the ">" of "<b>" is followed by "x".
                        rrcd1("testo").Value = TestoRiga
                        rrcd1.Update()
                        TestoRiga = ""
                        rrcd1.AddNew()
                    End If
                End If
            Next
            ' The text left after the last split goes into the newest row added, or back into the
            ' original row when no split happened.
            rrcd1("testo").Value = TestoRiga
            rrcd1.Update()
            rrcd1.MoveNext()

        Loop
        rrcd1.Close()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
#End Region
End Class
