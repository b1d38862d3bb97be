' Builds a CBI XML payment request file for the current distinta from PagamentiDistintaDefinitiva
' rows still marked Emetti = 1 and Presentata = 0, choosing SEPA euro rows or non-SEPA rows by
' P_Sepa. Each routine sums the amounts for the header, reads the CBI identifiers, opens the
' matching rows in key order, writes the header, one detail block per row through
' RigaInvioFdiNoSepa, then the closing tags. The two routines share form-level state such as sql,
' rrcdPag, Stringa, NumeroFattura, NumeroPagamentoDistinta and the progress counters PP and P. The
' text file must be opened with ApriTesto before any AggiungiTesto and closed with ChiudiTesto.
' EmissioneEstero also stamps each row and marks it Presentata, while EmissioneEsteroTemp writes
' the file without setting those fields.
Imports ADODB

Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' C_str is passed unchanged to ApriTesto and ChiudiTesto, so it names the target of the
    ''' generated flow.
    ''' </summary>
    Private Sub EmissioneEstero(ByVal C_str As String)
        Dim Tot As Decimal
        Dim InnTot As Decimal
        Dim nrPagTotSia As Integer

        ' With no emission amount or no bank account the routine returns before touching the
        ' database or the file.
        If IsNt(Me.ImportoEmissione.Text) Then Exit Sub
        If IsNt(C_ContoBanca) Then Exit Sub
        On Error GoTo Err_EmissioneEstero
        ' This normalises null Manuale to 0 across the whole table, not only the current distinta.
        sql = "UPDATE   PagamentiDistintaDefinitiva set  Manuale =0 where Manuale is null"
        cn.Execute(sql)
        ' The counters restart here, so payment numbering begins at 1 on every run.
        TotaleDistinta.Text = 0
        QuantePagamento = 0
        NumeroPagamentoDistinta = 0
        ' DataComodo is the day after the TextBox2 date; DateSerial rolls the day over, so 31/01
        ' gives 01/02.
        DataComodo = DateSerial(Year(CDate(TextBox2.Text)), Month(CDate(TextBox2.Text)), Day(CDate(TextBox2.Text)) + 1)
        Tot = 0
        sql = "Select   Sum(ImportoPagamento) FROM PagamentiDistintaDefinitiva  "
        sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa = 1 "
            sql = sql & vbCrLf & " AND PagInEuro = 1 "
        Else
            sql = sql & vbCrLf & " AND Sepa = 0 "
        End If
        sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "

        rrcdPag.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcdPag.EOF = True Then
            rrcdPag.Close()
            Exit Sub
        End If
        ' InnTot goes into the file header. This sum query uses the same ImportoPagamento -
        ' ImportoRitenuta filter as the detail query below.
        InnTot = rrcdPag.Fields(0).Value
        rrcdPag.Close()

        Dim IdRich As String
        Dim NomeEnte As String
        ' Errors are ignored while the CBI identifiers are read. A failed call leaves the value
        ' empty, so the fallback below applies. The error handler is turned back on right after
        ' the identifiers are read.
        On Error Resume Next
        IdRich = F_IdentificativoCBI()
        If IsNt(IdRich) Then IdRich = "SIA" & CodiceSia
        IdRich = Trim(IdRich)
        NomeEnte = F_EnteCBI()
        If IsNt(NomeEnte) Then NomeEnte = "SIA"
        Firma = F_Firma()
        On Error GoTo Err_EmissioneEstero
        sql = " SELECT "
        sql = sql & vbCrLf & " *"

        sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "

        sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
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

        ' A keyset cursor with pessimistic locking lets the loop write each row back in place
        ' through Update.
        rrcdPag.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcdPag.EOF = True Then
            rrcdPag.Close()
            Exit Sub
        End If

        ' Moving to the end and back makes RecordCount reliable; nrPagTotSia counts every fetched
        ' row, including any the loop treats as zero-amount.
        rrcdPag.MoveLast()
        rrcdPag.MoveFirst()
        nrPagTotSia = rrcdPag.RecordCount
        Tot = 0
        ' The file must be open before XMLNoSepaTesta writes the header.
        ApriTesto(C_str)

        XMLNoSepaTesta(nrPagTotSia, InnTot, StringaDistinta, IdRich, NomeEnte)

        On Error GoTo Err_EmissioneEstero
        Do While rrcdPag.EOF = False
            ' Rows with ImportoPagamento of zero or less skip numbering and the total, but are
            ' still registered, updated and written with the current NumeroPagamentoDistinta.
            If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then
            Else
                NumeroPagamentoDistinta += 1
                Dim InnImp As Decimal
                InnImp = rrcdPag.Fields("ImportoPagamento").Value
                Tot = Tot + InnImp

                NumeroFattura = ""
                If Not IsNt(rrcdPag.Fields("NumeroFattura").Value) Then
                    Stringa = Trim(rrcdPag.Fields("NumeroFattura").Value)
                    Dim InnLen As Integer
                    InnLen = Len(Stringa)
                    ' The number is padded to 24 characters; a value longer than 24 makes Space
                    ' fail on a negative count, and the error handler stops the run.
                    Stringa = Stringa + Space(24 - InnLen)
                    NumeroFattura = Stringa

                    NumeroFattura = FillR(NumeroFattura, 24)
                    ' The invoice date is appended as ddmmyy, so "A12" dated 05/03/2024 becomes
                    ' "A12" plus 21 spaces plus "050324", 30 characters in all.
                    NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & Strings.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
                Else
                    If Not IsNt(rrcdPag.Fields("MaxDataFatt").Value) Then
                        ' Without an invoice number, the text is "Fatt.sino al " plus the date,
                        ' padded to 24, with no ddmmyy suffix.
                        Stringa = "Fatt.sino al " & Trim(rrcdPag.Fields("MaxDataFatt").Value)
                        Dim InnLen As Integer
                        InnLen = Len(Stringa)
                        Stringa = Stringa + Space(24 - InnLen)
                        NumeroFattura = Stringa

                        NumeroFattura = FillR(NumeroFattura, 24)
                    End If
                End If
                TotaleDistinta.Text = Tot
            End If
            ' The row takes NrLggPag right after LggRegistra runs, so that call has to stay ahead
            ' of the field assignments.
            LggRegistra()
            rrcdPag.Fields("NumeroPagamento").Value = NumeroPagamentoDistinta
            rrcdPag.Fields("IdSede").Value = Id_SedeGlobale
            rrcdPag.Fields("NumeroTransazione").Value = NrLggPag

            ' Setting Presentata keeps the row out of later runs, since every query here filters
            ' on Presentata = 0.
            rrcdPag.Fields("Presentata").Value = 1
            rrcdPag.Update()
            'Scrive la riga nel file Flusso
            RigaInvioFdiNoSepa(NumeroPagamentoDistinta)


            ' When the running value passes the bar's Maximum it wraps back to P, so the
            ' assignment to ProgressBar1.Value stays within range.
            PP = PP + P
            If PP > ProgressBar1.Maximum Then PP = P
            ProgressBar1.Value = PP

            rrcdPag.MoveNext()
        Loop
        rrcdPag.Close()
        PP = 0
        P = 0
        ' After the last row, the payment block and the request root are closed, and only then is
        ' the file closed.
        Stringa = Space(5) & "</PmtInf>"
        AggiungiTesto(Stringa)
        Stringa = "</CBIPaymentRequest>"
        AggiungiTesto(Stringa)
        ChiudiTesto(C_str)
        ' The message reports NrInizio and NrNrFine as the registration range.
        MsgBox("Num. Reg. da " & NrInizio & " a " & NrNrFine)
        ' This set-based pass repeats the selection filter and marks any still-matching row as
        ' Presentata; rows already updated in the loop no longer match.
        sql = "UPDATE PagamentiDistintaDefinitiva SET Presentata = 1"
        sql = sql & vbCrLf & " WHERE NumeroDistinta =" & Id_Distinta
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa = 1 "
            sql = sql & vbCrLf & " AND PagInEuro = 1 "
        Else
            sql = sql & vbCrLf & " AND Sepa = 0 "
        End If
        sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
        cn.Execute(sql)

        Exit Sub
' The handler closes the recordset and leaves the sub. The sql written to the log is the last one
' built, which may not be the one that failed.
Err_EmissioneEstero:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' A pending edit is cancelled before the recordset is closed, so a half-stamped row is not
        ' written back.
        If rrcdPag.State = ObjectStateEnum.adStateOpen Then
            If rrcdPag.EditMode <> EditModeEnum.adEditNone Then rrcdPag.CancelUpdate()
            rrcdPag.Close()
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds the same file from the same selection, but it does not register rows or set
    ''' NumeroPagamento, IdSede, NumeroTransazione or Presentata, so the rows stay eligible for a
    ''' later real emission.
    ''' </summary>
    Private Sub EmissioneEsteroTemp(ByVal C_str As String)
        Dim Tot As Decimal
        Dim InnTot As Decimal
        Dim nrPagTotSia As Integer

        If IsNt(Me.ImportoEmissione.Text) Then Exit Sub
        If IsNt(C_ContoBanca) Then Exit Sub
        On Error GoTo Err_EmissioneEstero
        sql = "UPDATE   PagamentiDistintaDefinitiva set  Manuale =0 where Manuale is null"
        cn.Execute(sql)
        TotaleDistinta.Text = 0
        QuantePagamento = 0
        NumeroPagamentoDistinta = 0
        DataComodo = DateSerial(Year(CDate(TextBox2.Text)), Month(CDate(TextBox2.Text)), Day(CDate(TextBox2.Text)) + 1)
        Tot = 0
        sql = "Select   Sum(ImportoPagamento) FROM PagamentiDistintaDefinitiva  "
        sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa = 1 "
            sql = sql & vbCrLf & " AND PagInEuro = 1 "
        Else
            sql = sql & vbCrLf & " AND Sepa = 0 "
        End If
        sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "

        rrcdPag.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcdPag.EOF = True Then
            rrcdPag.Close()
            Exit Sub
        End If
        InnTot = rrcdPag.Fields(0).Value
        rrcdPag.Close()

        Dim IdRich As String
        Dim NomeEnte As String
        ' As in EmissioneEstero, a failing identifier call leaves the value empty and the SIA
        ' fallbacks apply.
        On Error Resume Next
        IdRich = F_IdentificativoCBI()
        If IsNt(IdRich) Then IdRich = "SIA" & CodiceSia
        IdRich = Trim(IdRich)
        NomeEnte = F_EnteCBI()
        If IsNt(NomeEnte) Then NomeEnte = "SIA"
        Firma = F_Firma()
        On Error GoTo Err_EmissioneEstero
        sql = " SELECT "
        sql = sql & vbCrLf & " *"

        sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "

        sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
        sql = sql & vbCrLf & " AND   Emetti =1 "
        sql = sql & vbCrLf & " AND   Presentata =0 "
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

        rrcdPag.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcdPag.EOF = True Then
            rrcdPag.Close()
            Exit Sub
        End If

        ' RecordCount is read after the round trip so the header gets the full row count.
        rrcdPag.MoveLast()
        rrcdPag.MoveFirst()
        nrPagTotSia = rrcdPag.RecordCount
        Tot = 0
        ApriTesto(C_str)
        XMLNoSepaTesta(nrPagTotSia, InnTot, StringaDistinta, IdRich, NomeEnte)

        On Error GoTo Err_EmissioneEstero
        Do While rrcdPag.EOF = False
            If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then
            Else
                NumeroPagamentoDistinta += 1
                Dim InnImp As Decimal
                InnImp = rrcdPag.Fields("ImportoPagamento").Value
                Tot = Tot + InnImp

                ' This reads MaxNumFatt rather than NumeroFattura, and there is no fallback text.
                ' When the value is missing, NumeroFattura stays empty.
                NumeroFattura = ""
                If Not IsNt(rrcdPag.Fields("MaxNumFatt").Value) Then
                    Stringa = Trim(rrcdPag.Fields("MaxNumFatt").Value)
                    Dim InnLen As Integer
                    InnLen = Len(Stringa)
                    Stringa = Stringa + Space(24 - InnLen)
                    NumeroFattura = Stringa

                    NumeroFattura = FillR(NumeroFattura, 24)
                    NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & Strings.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
                End If
                TotaleDistinta.Text = Tot
            End If
            ' No field is assigned in this routine before Update, so the call writes no new
            ' values.
            rrcdPag.Update()
            'Scrive la riga nel file Flusso
            RigaInvioFdiNoSepa(NumeroPagamentoDistinta)


            PP = PP + P
            If PP > ProgressBar1.Maximum Then PP = P
            ' The same wrap rule keeps the progress value within the bar's Maximum.
            ProgressBar1.Value = PP

            rrcdPag.MoveNext()
        Loop
        rrcdPag.Close()
        PP = 0
        P = 0
        Stringa = Space(5) & "</PmtInf>"
        AggiungiTesto(Stringa)
        Stringa = "</CBIPaymentRequest>"
        AggiungiTesto(Stringa)
        ' The file is closed here without any database update, so running this routine again
        ' yields the same rows.
        ChiudiTesto(C_str)

        Exit Sub
Err_EmissioneEstero:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next carries on at the statement after the one that failed, so one bad row does
        ' not stop the loop, and the file can still be closed; the recordset is not closed by this
        ' handler.
        Resume Next
    End Sub
End Class
