' Writes a batch of payments as a CBI XML payment file and handles the date, grid and tab events
' of the same payment-issue form. Before writing, the export normalises and updates the batch
' rows, reads the batch total for the header, then walks the matching rows in order, updating each
' row and emitting one creditor block per row before closing the XML and the file. Both the export
' and the date handler use the shared batch number Id_Distinta, the connection cn and the sql
' string. The export reads the submission date from TextBox2, which the Enter-key handler
' validates and stores on the unsubmitted batch rows. The grid handlers record scroll and row
' positions, recompute totals, start editing on editable columns and clear filters.
Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' C_str is passed unchanged to ApriTesto and ChiudiTesto, so it names the file being written.
    ''' The sub returns without writing anything if the amount or bank account is empty, or if no
    ''' row passes the filters.
    ''' </summary>
    Private Sub EmissioneEsteroTemp(ByVal C_str As String)
        Dim ImportoPagamento, ImportoTotale, ImportoTotale1 As Decimal
        Dim NumeroRecord As Integer
        Dim L As Integer
        Dim Cid As Double

        Dim Tp As String
        Dim NomeCBI As String

        If IsNt(ImportoEmissione.Text) Then Exit Sub

        If IsNt(C_ContoBanca) Then Exit Sub
        On Error GoTo Errore
        ' Null Manuale values become 0 so the "Manuale = 0" filters below also match those rows.
        sql = "UPDATE   PagamentiDistintaDefinitiva set  Manuale =0 where Manuale is null"

        cn.Execute(sql)

        TotaleDistinta.Text = 0
        QuantePagamento = 0
        NumeroPagamentoDistinta = 0

        ' DateSerial rolls an overflowing day into the next month, so a date of the 31st of a
        ' 31-day month gives the 1st of the following month.
        DataComodo = DateSerial(Year(TextBox2.Text), Month(TextBox2.Text), Day(TextBox2.Text) + 1)
        ImportoTotale1 = 0

        ' Only non-manual rows of this batch with a nonzero IdContoF get IdContoF copied into
        ' IdContoD.
        sql = "UPDATE   PagamentiDistintaDefinitiva set  IdContoD = IdContoF "
        sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   Manuale =0 and not IdContoF IS NULL AND NOT IdContoF=0 "

        cn.Execute(sql)

        ' The header total is computed before any row is written. It uses the same batch, amount, Emetti,
        ' Presentata and Sepa filters as the row query below, so a change to one needs the same
        ' change in the other.
        sql = "Select   Sum(ImportoPagamento-ImportoRitenuta) FROM PagamentiDistintaDefinitiva  " ''Controlla se ci sono Pagamenti in Distinte con lo stesso numero (o altre)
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
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A missing or null sum means no row qualifies, so the export stops before any file is
        ' opened.
        If rrcdPag.EOF OrElse IsDBNull(rrcdPag.Fields(0).Value) Then
            rrcdPag.Close()
            Exit Sub
        Else
            ImportoTotale1 = rrcdPag.Fields(0).Value

            rrcdPag.Close()

        End If

        ' Errors in the identifier lookups are ignored. An empty result falls back to "SIA" plus
        ' CodiceSia for the name and to "SIA" for the issuer type.
        On Error Resume Next
        NomeCBI = F_IdentificativoCBI()

        If IsNt(NomeCBI) Then
            NomeCBI = "SIA" & CodiceSia
        End If
        NomeCBI = Trim(NomeCBI)
        Tp = F_EnteCBI()
        If IsNt(Tp) Then
            Tp = "SIA"

        End If

        Firma = F_Firma()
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
        ' The ordering by supplier, project and office sets the order of the creditor blocks in
        ' the file. The keyset cursor with a pessimistic lock lets each row be updated as the loop
        ' passes it.
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcdPag.EOF Then
            rrcdPag.Close()
            Exit Sub
        Else
            ' The move to the last row and back ensures RecordCount covers every fetched row
            ' before it goes into the header.
            rrcdPag.MoveLast()
            rrcdPag.MoveFirst()

            NumeroRecord = rrcdPag.RecordCount


            ImportoTotale = 0

            ApriTesto(C_str)


            ' The header receives the row count and the total summed beforehand, not the running
            ' ImportoTotale, so header and rows agree only while both queries use the same
            ' filters.
            Call XMLNoSepaTesta(NumeroRecord, ImportoTotale1, StringaDistinta, NomeCBI, Tp)

            ' From here, a failure jumps to Errore, which shows the message, saves the failing SQL
            ' text and resumes at the next statement, so one bad row does not end the loop.
            On Error GoTo Errore

            Do While Not rrcdPag.EOF

                If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then

                Else

                    NumeroPagamentoDistinta = NumeroPagamentoDistinta + 1

                    ' The net amount is the payment minus the withholding. For example, 1000 with
                    ' 200 withheld adds 800 to the running total.
                    ImportoPagamento = rrcdPag.Fields("ImportoPagamento").Value - rrcdPag.Fields("ImportoRitenuta").Value


                    ImportoTotale = ImportoTotale + ImportoPagamento


                    ' The supplier id is right-aligned in a 12-character field.
                    idCliente = RSet(rrcdPag.Fields("idFornitore").Value, 12)


                    ' The invoice reference is built from the first source that is present: the
                    ' invoice number, then the invoice date, then the note. Each is trimmed and
                    ' cut or padded to 24 characters.
                    If Not IsNt(rrcdPag.Fields("MaxNumFatt").Value) Then

                        Stringa = Strings.Left(Trim(rrcdPag.Fields("MaxNumFatt").Value), 24)
                        L = Len(Stringa)
                        Stringa = Stringa & Space(24 - L)
                        NumeroFattura = Stringa
                        NumeroFattura = FillR(NumeroFattura, 24)
                        ' Six digits are appended as day, month and two-digit year of MaxDataFatt.
                        ' Day 5 of month 3 gives "0503" followed by the year's last two digits,
                        ' making 30 characters in all.
                        NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & Strings.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)

                    Else
                        If Not IsNt(rrcdPag.Fields("MaxDataFatt").Value) Then

                            ' Here the invoice date text follows a fixed prefix, and the whole is
                            ' padded with spaces to 24 characters.
                            Stringa = "Fatt.sino al " & Trim(rrcdPag.Fields("MaxDataFatt").Value)
                            L = Len(Stringa)
                            Stringa = Stringa & Space(24 - L)
                            NumeroFattura = Stringa
                            NumeroFattura = FillR(NumeroFattura, 24)

                        Else
                            If IsDBNull(rrcdPag.Fields("Note").Value) Then Stringa = "" Else Stringa = Trim(rrcdPag.Fields("Note").Value)
                            L = Len(Stringa)
                            If L > 24 Then

                                Stringa = Strings.Left(Stringa, 24)
                                NumeroFattura = Stringa

                            Else

                                Stringa = Stringa & Space(24 - L)
                                NumeroFattura = Stringa

                            End If
                            NumeroFattura = FillR(NumeroFattura, 24)
                        End If

                    End If

                    TotaleDistinta.Text = ImportoTotale

                End If


                ' Update and RigaCreditoreNoSepa run for every row the cursor returns, outside the
                ' amount check, and each creditor block takes the current value of
                ' NumeroPagamentoDistinta.
                rrcdPag.Update()

                Call RigaCreditoreNoSepa(NumeroPagamentoDistinta)

                'Progress


                Cid = rrcdPag.Fields("IdFornitore").Value

                ' The progress value advances by step P and wraps back to P once it would pass the
                ' bar's maximum, so the ProgressBar value stays in range.
                PP = PP + P
                If PP > ProgressBar1.Maximum Then PP = P

                ProgressBar1.Value = CInt(PP)

                rrcdPag.MoveNext()


            Loop
            rrcdPag.Close()
            ' The progress accumulator and step are reset so the next run starts from zero.
            PP = 0
            P = 0

            ' The end tags written after the last creditor close the payment-information block and
            ' then the CBI request root.
            Stringa = Space(5) & "</PmtInf>"

            AggiungiTesto(Stringa)

           
            Stringa = "</CBIPaymentRequest>"

            AggiungiTesto(Stringa)
            ''Chiude Il file
            ChiudiTesto(C_str)


        End If
        Exit Sub
' Resume Next continues after the failing statement, so a failure in the setup updates still lets
' the export go on.
Errore:
		MsgBox(Err.Description)
        SalvaInTxtComando(sql)

		Resume Next

    End Sub


    ''' <summary>
    ''' All text is selected on entry so typing replaces the whole date.
    ''' </summary>
    Private Sub Data_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Enter
        With TextBox2
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub FolderBrowserDialog1_HelpRequest(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderBrowserDialog1.HelpRequest

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' Only Enter (code 13) triggers validation, and marking the key as handled stops it from
        ' reaching the control.
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            Val_Data = TextBox2.Text
            Formatta_data(Val_Data, valida)

            If valida = False Then
                TextBox2.SelectionStart = 0
                TextBox2.SelectionLength = Len(TextBox2.Text)
                TextBox2.Focus()
                Exit Sub
            Else
                TextBox2.Text = Val_Data
                ' A date earlier than the fiscal-year start, or with a year more than one past the
                ' current year, is rejected and cleared. In year Y, any date in year Y+2 fails.
                If CDate(TextBox2.Text) < Id_DataEsercizio Then
                    MsgBox(S_WrongDate)
                    TextBox2.Text = ""
                    Exit Sub
                End If

                If Not IsNt(TextBox2.Text) Then

                    If Year(TextBox2.Text) > Year(Today) + 1 Then
                        MsgBox(S_WrongDate)
                        TextBox2.Text = ""
                        Exit Sub
                    End If

                    ' The date is written to both tables for this batch's unsubmitted rows only,
                    ' and exchange rates are refreshed afterwards.
                    sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
                    sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                    sql = sql & vbCrLf & " AND Presentata =0"

                    cn.Execute(sql)

                    sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
                    sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                    sql = sql & vbCrLf & " AND Presentata =0"

                    cn.Execute(sql)
                    AggiornaTassoCambio()

                End If

                Call CalcolaTotale()
                TextBox1.Focus()
            End If

            Call CalcolaTotale()
            TextBox1.Focus()
        End If
    End Sub


    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next

        ' The first visible row and the current row index are stored in PosStart2 and PosDgv2
        ' before the totals are recalculated.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then Exit Sub

        Cursor = Cursors.AppStarting
        Call CalcolaTotale()

        Cursor = Cursors.Default
        Exit Sub
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index


        ' F12 removes the auto-filter and resets the template and every row to height 19. Any
        ' other key records the positions and recalculates totals.
        If eventArgs.KeyCode = Keys.F12 Then


            DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid2)

            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else


            If IsNt(DataGrid2.Rows.Count) Then Exit Sub

            On Error Resume Next

            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

            PosDgv2 = DataGrid2.CurrentRow.Index

            Call CalcolaTotale()

        End If
    End Sub

    Private Sub TabPage1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Enter
        Call Ridimensiona()
    End Sub
    Private Sub DataGrid2_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        Dim aa As String

        ' Clicking a listed column opens its cell for editing. Clicking the Emetti column, matched
        ' case-insensitively, calls RidimensionaEmissione instead.
        aa = DataGrid2.Columns(e.ColumnIndex).Name
        Select Case aa
            Case "CCorrente", "Iban"
                DataGrid2.BeginEdit(True)

            Case "SWIFT", "Banca", "Intestatario"
                DataGrid2.BeginEdit(True)

            Case "NumeroFattura"
                DataGrid2.BeginEdit(True)

            Case "Sportello"
                DataGrid2.BeginEdit(True)

            Case "MaxDataFatt"
                DataGrid2.BeginEdit(True)

            Case "MaxNumFatt"
                DataGrid2.BeginEdit(True)

            Case "ImportoRitenuta"
                DataGrid2.BeginEdit(True)

            Case "Description"
                DataGrid2.BeginEdit(True)

            Case "Note"
                DataGrid2.BeginEdit(True)

            Case Else
                If LCase(aa) = "emetti" Then
                    Call RidimensionaEmissione()
                    Exit Sub
                End If

        End Select
    End Sub

End Class
