' Handles the issue of a non-SEPA payment batch (distinta) and remembers grid cell values before
' they are edited. Button1 checks the bank account, batch number, amount and the two dates, then
' asks for confirmation. It then writes the presentation date and value date onto the batch's
' pending non-SEPA rows, calls AggiornaTassoCambio and prints the batch. Next it asks for a
' folder, builds the XML file name and passes the full path to EmissioneEstero. Any unpaid,
' unpresented rows are then moved to a freshly numbered batch. The methods share form state such
' as Id_Distinta, C_ContoBanca, sql, cn and the grid position fields.
Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If IsNt(C_ContoBanca) Then
            Exit Sub
        End If
        If IsNt(Id_Distinta) Then
            Exit Sub
        End If
        ' The amount must pass IsNt and be non-negative; zero is accepted, and the earlier checks
        ' exit without moving focus.
        If IsNt(ImportoEmissione.Text) Then
            Exit Sub
        End If
        If CDbl(ImportoEmissione.Text) < 0 Then
            Exit Sub
        End If
        ' Each date box must parse as a date and pass IsNt; on failure focus moves to that box so
        ' the user can correct it.
        If IsDate(TextBox2.Text) = False Then
            TextBox2.Focus()
            Exit Sub
        Else
            If IsNt(TextBox2.Text) Then
                TextBox2.Focus()
                Exit Sub
            End If
        End If

        If IsDate(TextBox1.Text) = False Then
            TextBox1.Focus()
            Exit Sub
        Else
            If IsNt(TextBox1.Text) Then
                TextBox1.Focus()
                Exit Sub
            End If
        End If
        Dim Rcusana As String
        ' From here any runtime error shows its description and resumes at Etk, so a failure in
        ' the updates or printing still leads on to choosing the export folder.
        On Error GoTo Errore
        Dim message = S_Sicuro() & vbNewLine & "Sarà emessa una distinta di pagamento " & vbNewLine & "ed i valori saranno contabilizzati!!!"
        Dim style = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
        Dim response = MsgBox(message, style)
        If response = MsgBoxResult.No Then
            Exit Sub
        End If
        Close_rrcd()

        ' Only rows of this batch that are non-SEPA, flagged Emetti and not yet presented get the
        ' date; both tables receive the same presentation date.
        If IsNt(TextBox2.Text) Then
        Else
            'aggiorno Pagamenti effettuare data di presentazione
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbNewLine & " AND Sepa = 0"
            sql = sql & vbNewLine & " AND   Emetti =1 "
            sql = sql & vbNewLine & " AND   Presentata =0 "
            cn.Execute(sql)
            'aggiorno Distinta data di presentazione
            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbNewLine & " AND Sepa = 0"
            sql = sql & vbNewLine & " AND   Emetti =1 "
            sql = sql & vbNewLine & " AND   Presentata =0 "
            cn.Execute(sql)


        End If
        If IsNt(TextBox1.Text) Then
        Else
            'aggiorno Distinta DataValuta
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox1.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbNewLine & " AND Sepa = 0"
            sql = sql & vbNewLine & " AND   Emetti =1 "
            sql = sql & vbNewLine & " AND   Presentata =0 "
            cn.Execute(sql)
        End If

        Id_banca = C_ContoBanca

        AggiornaTassoCambio()
        StampaDistinta(Id_Distinta)

Etk:
        ' Etk is re-entered after an error or when the user cancels the file-name prompt, so the
        ' folder is asked again; a folder for which IsNt holds ends the procedure.
        dirSelected = BrowseFolderNew(FolderBrowserDialog1)
        If IsNt(dirSelected) Then
            Exit Sub
        End If
        ApriDbSede.Stringa = Replace(dirSelected, "\\", "\", , , vbBinaryCompare)

        Dim ContoBanca As String = CaricaValore("conti", "ContoReport", "idconto", C_ContoBanca)
        ' Dots in the account's report code become underscores before it goes into the file name.
        ContoBanca = Replace(ContoBanca, ".", "_", , , vbBinaryCompare)
        StringaDistinta = "NONSEPA_"
        StringaDistinta = StringaDistinta & ContoBanca & "_"
        ' Year, month and day are appended unpadded, so month 3 and day 5 add "35", followed by
        ' the current hour, minute and second.
        StringaDistinta = StringaDistinta & Year(CDate(TextBox2.Text)) & Month(CDate(TextBox2.Text)) & Day(CDate(TextBox2.Text))
        StringaDistinta = StringaDistinta & Hour(Now)
        StringaDistinta = StringaDistinta & Minute(Now)
        StringaDistinta = StringaDistinta & Second(Now)
        StringaDistinta = StringaDistinta & "_" & Id_Distinta & ".XML"
        message = "Nome Distinta:" & StringaDistinta
        style = MsgBoxStyle.OkCancel
        response = MsgBox(message, style)
        If response = MsgBoxResult.Cancel Then
            GoTo Etk
        End If
        Rcusana = dirSelected & "\" & StringaDistinta
        ProgressBar1.Visible = True
        EmissioneEstero(Rcusana)

        ProgressBar1.Visible = False
        'incremetare il numero della distinta
        On Error GoTo ErroreNumerazione
        sql = " SELECT "
        sql = sql & vbNewLine & " *"
        sql = sql & vbNewLine & " From FornitoriEmettiPagamenti As PED "
        sql = sql & vbNewLine & "   WHERE PED.NumeroDistinta =" & Id_Distinta
        sql = sql & vbNewLine & " AND   Pagato = 0 "
        sql = sql & vbNewLine & " AND   Presentata = 0 "
        sql = sql & vbNewLine & " AND   Sepa =0 "
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Leftover unpaid, unpresented non-SEPA rows mean the batch was only partly issued; the
        ' recordset is closed before the new number is generated and the rows are reassigned.
        If Not rrcdPag.EOF Then
            rrcdPag.Close()
            ' The old number is kept so the UPDATE can find the rows after Id_Distinta has been
            ' overwritten.
            Dim DistintaPrecedente = Id_Distinta
            'generare il nuovo numero della distinta
            Id_Distinta = F_NumeroDistintaPagamento()
            'sposto i pagamenti non presentati sulla nuova distinta
            sql = " UPDATE "
            sql = sql & vbNewLine & "  FornitoriEmettiPagamenti Set NumeroDistinta= " & Id_Distinta
            sql = sql & vbNewLine & "   WHERE  NumeroDistinta =" & DistintaPrecedente
            sql = sql & vbNewLine & " AND   Pagato = 0 "
            sql = sql & vbNewLine & " AND   Presentata = 0 "
            sql = sql & vbNewLine & " AND   Sepa =0 "
            cn.Execute(sql)
            Me.Close()
            Exit Sub
        End If
        rrcdPag.Close()
        Me.Close()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Etk
ErroreNumerazione:
        MsgBox(Err.Description)
        Exit Sub
    End Sub
    Private Sub DataGrid2_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid2.DataError
        Dim displayErrorDialog As String = e.ToString
        e.ThrowException = False
    End Sub

    Private Sub DataGrid2_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit
        ' The scroll start and current row are recorded, and C_rig mirrors the row index, so other
        ' code can restore the position after the edit.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        C_rig = PosDgv2
        ' Rows without an idautonumber value exit before the original value is saved.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idautonumber").Value) Then
            Exit Sub
        End If
        Dim dato As String
        dato = DataGrid2.Columns(e.ColumnIndex).Name
        ' Errors while reading the cell are ignored so that the edit can still begin.
        On Error Resume Next

        'prima salva il valore originale della cella
        SalvaValore = DataGrid2.Rows(PosDgv2).Cells(dato).Value

    End Sub

End Class
