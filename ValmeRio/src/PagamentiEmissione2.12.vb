' Builds a CBI payment request text file for one payment batch (Id_Distinta), in either the SEPA
' or the non-SEPA variant chosen by P_Sepa. EmissioneTemp first prepares the batch rows in
' PagamentiDistintaDefinitiva, then sums their net amounts for the header and writes it with
' XMLSepaTesta. It then walks the same filtered rows, building an invoice reference and writing a
' creditor block for each row. Last, it closes the PmtInf and CBIPaymentRequest elements and the
' file. The rrcdPag recordset is reused for both queries, and sql always holds the last statement
' so the error handler can save it.
Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    Private Sub EmissioneTemp(ByVal C_str As String)
        ' With no amount or no bank account the method returns before touching the database or the
        ' file.
        If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
        If IsNothing.IsNt(C_ContoBanca) Then Exit Sub
        On Error GoTo GestioneErrori
        ' Turning NULL into 0 here lets the "Manuale =0" filter in the next update also match rows
        ' whose flag was never set.
        sql = "UPDATE   PagamentiDistintaDefinitiva set Manuale =0 WHERE Manuale IS NULL "
        cn.Execute(sql)

        Dim Totale_Decimal As Decimal
        Dim IdentificativoCBI As String
        Dim EnteCBI As String
        Dim Quante As Decimal
        TotaleDistinta.Text = 0
        QuantePagamento = 0
        NumeroPagamentoDistinta = 0
        ' DateSerial rolls an overflowing day into the next month, so the last day of a month
        ' gives the first day of the following one.
        DataComodo = DateSerial(Year(TextBox2.Text), Month(TextBox2.Text), Day(TextBox2.Text) + 1)
        Totale_Decimal = 0
        ' Rows not set by hand take IdContoF as their IdContoD, but only when IdContoF is present
        ' and nonzero.
        sql = "UPDATE   PagamentiDistintaDefinitiva set  IdContoD = IdContoF "
        sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   Manuale =0 and not IdContoF IS NULL AND NOT IdContoF=0 "
        cn.Execute(sql)

        ' The header total is net of withholding and uses the same filters as the payment query,
        ' including its "> 0" condition.
        sql = "Select   Sum(ImportoPagamento-ImportoRitenuta) FROM PagamentiDistintaDefinitiva  "
        sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa = 1 "
            sql = sql & vbCrLf & " AND PagInEuro = 1 "
        Else
            sql = sql & vbCrLf & " AND Sepa = 0 "
        End If
        ' The SUM query always returns one row, so the EOF test only guards against an empty
        ' recordset.
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcdPag.EOF Then
            rrcdPag.Close()
            Exit Sub
        Else
        End If
        Quante = rrcdPag.Fields(0).Value
        rrcdPag.Close()

        ' Without a stored identifier, "SIA" followed by CodiceSia is used, and the result is
        ' trimmed either way.
        IdentificativoCBI = F_IdentificativoCBI()
        If IsNothing.IsNt(IdentificativoCBI) = True Then IdentificativoCBI = "SIA" & CodiceSia
        IdentificativoCBI = Trim(IdentificativoCBI)
        EnteCBI = F_EnteCBI()
        If IsNothing.IsNt(EnteCBI) = True Then EnteCBI = "SIA"
        Firma = F_Firma()

        sql = " SELECT "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "
        sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
        ' These filters must match the sum query, or the header total and count would disagree
        ' with the rows written.
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa = 1 "
            sql = sql & vbCrLf & " AND PagInEuro = 1 "
        Else
            sql = sql & vbCrLf & " AND Sepa = 0 "
        End If
        sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
        sql = sql & vbCrLf & " ORDER BY"

        sql = sql & vbCrLf & "  PED.NumeroDistinta"
        sql = sql & vbCrLf & " , PED.IdFornitore"
        sql = sql & vbCrLf & " , PED.IdProgettoRendiconto"
        sql = sql & vbCrLf & " , PED.IdSedeCompetenza"
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcdPag.EOF Then
            rrcdPag.Close()
            Exit Sub
        End If
        ' Moving to the last row and back makes RecordCount cover the whole keyset before it goes
        ' into the header.
        rrcdPag.MoveLast()
        rrcdPag.MoveFirst()
        Dim QuantiPagamenti As Integer
        QuantiPagamenti = rrcdPag.RecordCount

        Totale_Decimal = 0
        'inizia il file di remote
        GestioneTxt.ApriTesto(C_str)
        ' The header gets the row count and the net total before any payment is written, so both
        ' must be final here.
        XMLSepaTesta(QuantiPagamenti, Quante, StringaDistinta, IdentificativoCBI, EnteCBI)
        On Error GoTo GestioneErrori

        'parte il ciclo dei pagamenti
        Do While Not rrcdPag.EOF

            If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then
            Else '(3)
                NumeroPagamentoDistinta += 1
                Dim TotalePagamento As Decimal
                ' The net amount is payment minus withholding, so 1000 with 200 withheld adds 800
                ' to the running total.
                TotalePagamento = rrcdPag.Fields("ImportoPagamento").Value - rrcdPag.Fields("ImportoRitenuta").Value
                Totale_Decimal = Totale_Decimal + TotalePagamento

                ' The reference comes from the highest invoice number if present, otherwise from
                ' the invoice date, otherwise from Note, and is always 24 characters wide.
                If IsNothing.IsNt(rrcdPag.Fields("MaxNumFatt").Value) = False Then
                    Stringa = Trim(rrcdPag.Fields("MaxNumFatt").Value)
                    Dim Lunghezza As Integer
                    Lunghezza = Len(Stringa)
                    Stringa = Stringa & Space(24 - Lunghezza)
                    NumeroFattura = Stringa
                    NumeroFattura = FillR(NumeroFattura, 24)
                    ' A two-digit day, a two-digit month and the last two digits of the four-digit
                    ' year follow, giving 30 characters in all.
                    NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & Strings.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
                Else
                    If IsNothing.IsNt(rrcdPag.Fields("MaxDataFatt").Value) = False Then
                        Stringa = "Fatt.sino al " & Trim(rrcdPag.Fields("MaxDataFatt").Value)
                        Dim Lunghezza As Integer
                        Lunghezza = Len(Stringa)
                        Stringa = Stringa & Space(24 - Lunghezza)
                        NumeroFattura = Stringa
                        NumeroFattura = FillR(NumeroFattura, 24)
                    Else
                        If IsDBNull(rrcdPag.Fields("Note").Value) Then Stringa = "" Else Stringa = Trim(rrcdPag.Fields("Note").Value)
                        Dim Lunghezza As Integer
                        Lunghezza = Len(Stringa)
                        ' Longer notes are cut to their first 24 characters and shorter ones are
                        ' padded with spaces.
                        If Lunghezza > 24 Then
                            Stringa = Strings.Left(Stringa, 24)
                            NumeroFattura = Stringa
                        Else
                            Stringa = Stringa & Space(24 - Lunghezza)
                            NumeroFattura = Stringa
                        End If
                        NumeroFattura = FillR(NumeroFattura, 24)

                    End If
                End If

                TotaleDistinta.Text = Totale_Decimal
            End If


            ' CREDITORE
            RigaCreditoreSepa(NumeroPagamentoDistinta)

            Dim VoceSpesa As Double
            VoceSpesa = rrcdPag.Fields("IdFornitore").Value

            ' The bar steps by P and restarts at P once past Maximum: with Maximum 100 and P 30 it
            ' shows 30, 60, 90, then 30 again.
            PP = PP + P
            If PP > ProgressBar1.Maximum Then PP = P
            ProgressBar1.Value = PP
            rrcdPag.MoveNext()
        Loop
        rrcdPag.Close()

        PP = 0
        P = 0

        ' The five leading spaces indent the closing tag, and CBIPaymentRequest must be closed
        ' after PmtInf.
        Stringa = Space(5) & "</PmtInf>"
        AggiungiTesto(Stringa)

        Stringa = "</CBIPaymentRequest>"
        AggiungiTesto(Stringa)

        ChiudiTesto(C_str)
        Exit Sub
' Shows the error and saves the last SQL text, then closes the recordset if open and stops
' the emission.
GestioneErrori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' The file opened by ApriTesto is closed, so the next emission can open it again.
        ChiudiTesto(C_str)
        ' The recordset is closed only when open, because the error may come before it is opened
        ' or after it is closed.
        If rrcdPag.State = ADODB.ObjectStateEnum.adStateOpen Then rrcdPag.Close()
        Exit Sub

    End Sub
End Class
