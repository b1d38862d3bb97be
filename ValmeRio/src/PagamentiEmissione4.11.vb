' Prepares a temporary payment batch for issue: it totals the pending payments of one batch, loads
' their detail rows into an editable grid, and on a button press writes dates onto the pending
' rows and produces a file through either the SEPA or the non-SEPA emitter. CalcolaTotale and
' RidimensionaEmissione both filter on Id_Distinta, P_Sepa and Presentata = 0, so these form-level
' values decide what both the total and the grid show. Button5_Click calls CalcolaTotale before
' its checks and runs the date updates before the folder prompt, so the dates are stored even when
' the method exits at that prompt. All three methods build their SQL in the shared sql variable,
' and each overwrites it.
Imports System.Data.SqlClient
Imports ADODB

Partial Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sums ImportoPagamento over rows of the current batch that are not yet presented, have Emetti
    ''' = 1 and Manuale = 2, and whose Sepa flag matches P_Sepa. It shows the result with two
    ''' decimals in ImportoEmissione1. It applies none of the P_euro or P_Estero filters used by the
    ''' grid.
    ''' </summary>
    Private Sub CalcolaTotale()
        sql = "SELECT     "
        sql += vbNewLine & " Sum(ImportoPagamento) as ImportoDistinta"
        sql += vbNewLine & " FROM         "
        sql += vbNewLine & " PagamentiDistintaDefinitiva "
        sql += vbNewLine & " Where  "
        sql += vbNewLine & " numerodistinta = " & Id_Distinta
        sql += vbNewLine & " AND   Presentata=0"
        sql += vbNewLine & " AND   Emetti=1"
        sql += vbNewLine & " AND   Manuale=2"
        If P_Sepa Then
            sql += vbNewLine & " AND Sepa =1"
        Else
            sql += vbNewLine & " AND Sepa =0"
        End If
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Totale is reset first, so if reading the field raises an error, On Error Resume Next
        ' skips the assignment and the display shows 0.00.
        Totale = 0
        If Not rrcd0.EOF Then
            With rrcd0
                On Error Resume Next
                Totale = .Fields("ImportoDistinta").Value
            End With
        End If
        rrcd0.Close()
        ImportoEmissione1.Text = FormatNumber(Totale, 2)
    End Sub
    ''' <summary>
    ''' Loads the batch's unpresented rows into Elenco, binds them to DataGridView1, then sets
    ''' widths, visibility, headers and formats by column position. Grid indexes follow the SELECT
    ''' order, for example 17 = DF.ImportoPagamento, 19 = DF.ImportoPagamentoVal and 21 =
    ''' DF.Description, so adding or moving a selected column shifts every later index here and in
    ''' FormattaDataGridView1.
    ''' </summary>
    Private Sub RidimensionaEmissione()
        sql = " SELECT "
        sql += vbNewLine & " DF.NumeroDistinta"
        sql += vbNewLine & " , DF.CodiceSia"
        sql += vbNewLine & " , conti.ContoReport"
        sql += vbNewLine & " , conti.NomeConto"
        sql += vbNewLine & " , DF.Intestatario"
        sql += vbNewLine & " , DF.Banca"
        sql += vbNewLine & " , DF.Iban "
        sql += vbNewLine & " , DF.Swift "
        sql += vbNewLine & " , DF.CCorrente"
        sql += vbNewLine & " , DF.NumeroPagamento"
        sql += vbNewLine & " , DF.DataPresentazione"
        sql += vbNewLine & " , CB1.ContoReport+' '+ CB1.NomeConto as ContoInvio"
        sql += vbNewLine & " , CB2.ContoReport+' '+ CB2.NomeConto as Invii"
        sql += vbNewLine & " , DF.DataValuta"
        sql += vbNewLine & " , DF.MaxDataFatt"
        sql += vbNewLine & " , DF.MaxNumFatt"
        sql += vbNewLine & " , V.Descrizione"
        sql += vbNewLine & " , DF.ImportoPagamento"
        sql += vbNewLine & " , V1.Descrizione"
        sql += vbNewLine & " , DF.ImportoPagamentoVal"
        sql += vbNewLine & " , P.TitoloBreve"
        sql += vbNewLine & " , DF.Description"
        sql += vbNewLine & " , DF.Note"
        sql += vbNewLine & " , DF.IdAutonumber"
        sql += vbNewLine & " , DF.IDBanca"
        sql += vbNewLine & " , DF.IdConto"
        sql += vbNewLine & " , DF.IdProgettoRendiconto"
        sql += vbNewLine & " , DF.IdSedeCompetenza"
        sql += vbNewLine & " , DF.IdContoD"
        sql += vbNewLine & " , DF.IdContoF"
        sql += vbNewLine & " FROM   PagamentiDistintaDefinitiva DF "
        ' CB1 (via IdContoF) feeds ContoInvio and CB2 (via IdContoD) feeds Invii. Outer joins keep
        ' rows that have no such account, and those rows show null text.
        sql += vbNewLine & " LEFT OUTER JOIN conti CB1 ON  DF.IdContoF = CB1.IdConto "
        sql += vbNewLine & " LEFT OUTER JOIN conti CB2 ON  DF.IdContoD = CB2.IdConto "
        sql += vbNewLine & " LEFT OUTER JOIN conti ON  DF.IdBanca = conti.IdConto"
        ' These inner joins drop any row whose project, currency or original currency has no
        ' match, so such rows are neither listed nor editable here.
        sql += vbNewLine & " INNER JOIN Progetti P ON P.ID = DF.idprogettorendiconto"
        sql += vbNewLine & " INNER JOIN Valute V ON V.ID = DF.IdValuta"
        sql += vbNewLine & " INNER JOIN Valute V1 ON V1.ID = DF.IdValutaOr"
        sql += vbNewLine & " Where DF.numerodistinta = " & Id_Distinta
        If P_Sepa Then
            sql += vbNewLine & " AND Sepa = 1"
        Else
            sql += vbNewLine & " AND Sepa = 0"
        End If
        ' Optional narrowing: P_euro keeps only currency id 1001 and P_Estero only rows flagged
        ' Estero. Both filters can apply together.
        If P_euro Then
            sql += vbNewLine & " AND IdValuta = 1001"
        End If
        If P_Estero Then
            sql += vbNewLine & " AND Estero = 1"
        End If
        sql += vbNewLine & " AND Presentata =0"


        sql += vbNewLine & " ORDER BY"
        sql += vbNewLine & "  CB1.ContoReport+' '+ CB1.NomeConto "
        sql += vbNewLine & " , P.TitoloBreve"
        sql += vbNewLine & " , DF.ImportoPagamento"
        SalvaInTxtComando(sql)

        Apri_Cs()

        ' A new table on each call means the grid reflects only this load, replacing any earlier
        ' binding.
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGridView1.InitializeLifetimeService()
        Dim Bs As New System.Windows.Forms.BindingSource(Elenco, Nothing)
        DataGridView1.ReadOnly = False
        DataGridView1.DataSource = Bs

        If Me.DataGridView1.DataSource IsNot Nothing Then

            ' Each header cell is wrapped in an auto-filter header cell, which gives per-column
            ' filtering from the header, and every column gets a 10.2-pixel font.
            For Each c As DataGridViewColumn In Me.DataGridView1.Columns
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGridView1.RowTemplate.Height = 19


        ' DataTable.Load has already read every row, so the connection can close without affecting
        ' the bound grid.
        Cs_close(cs, Command01)
        DataGridView1.ReadOnly = False
        FormattaDataGridView1()

        ' Columns 1–3 (SIA code and debit bank fields), 9 (payment number), 14 and 15 are hidden
        ' but stay in the table.
        DataGridView1.Columns(0).Width = 50
        DataGridView1.Columns(1).Visible = False
        DataGridView1.Columns(2).Visible = False
        DataGridView1.Columns(3).Visible = False
        DataGridView1.Columns(4).Width = 180

        DataGridView1.Columns(5).Width = 180
        DataGridView1.Columns(6).Width = 180
        DataGridView1.Columns(7).Width = 100
        DataGridView1.Columns(8).Width = 100

        DataGridView1.Columns(9).Visible = False
        DataGridView1.Columns(10).Width = 70
        DataGridView1.Columns(11).Width = 150
        DataGridView1.Columns(12).Width = 150
        DataGridView1.Columns(13).Width = 70

        DataGridView1.Columns(14).Visible = False
        DataGridView1.Columns(15).Visible = False
        DataGridView1.Columns(16).Width = 50
        DataGridView1.Columns(17).Width = 90
        DataGridView1.Columns(18).Width = 50
        DataGridView1.Columns(19).Width = 90
        DataGridView1.Columns(20).Width = 180
        DataGridView1.Columns(21).Width = 150
        ' Indexes 22 onward (Note and the id columns) are hidden but remain in the bound rows.
        For i = 22 To DataGridView1.ColumnCount - 1 Step 1
            DataGridView1.Columns(i).Visible = False
        Next
        DataGridView1.Columns(1).HeaderText = "SIA"
        DataGridView1.Columns(2).HeaderText = "Banca"
        DataGridView1.Columns(3).HeaderText = "Banca debito"
        DataGridView1.Columns(8).HeaderText = "C/Corrente"
        DataGridView1.Columns(10).HeaderText = "Data Pr."

        DataGridView1.Columns(11).HeaderText = "Banca Dest."
        DataGridView1.Columns(12).HeaderText = "C/Partita"

        DataGridView1.Columns(13).HeaderText = "Data Val."
        DataGridView1.Columns(14).HeaderText = "Data Invio"
        DataGridView1.Columns(15).HeaderText = "Descr"
        DataGridView1.Columns(16).HeaderText = "Val."
        DataGridView1.Columns(17).HeaderText = "Importo"
        DataGridView1.Columns(18).HeaderText = "Val."
        DataGridView1.Columns(19).HeaderText = "Imp. Val."
        DataGridView1.Columns(20).HeaderText = "Progetto"
        DataGridView1.Columns(21).HeaderText = "Descrizione PD"

        ' Single-pass loops format the two amount columns: right-aligned with grouping and two
        ' decimals, for example 1234.5 shows as 1,234.50 under an English culture.
        For i = 17 To 17 Step 1
            DataGridView1.Columns(i).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns(i).Width = 90

            DataGridView1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 19 To 19 Step 1
            DataGridView1.Columns(i).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight
            DataGridView1.Columns(i).Width = 90

            DataGridView1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        ' Errors from here on are skipped, so an empty grid (no row 0) or a saved position past
        ' the last row does not stop the method.
        On Error Resume Next
        DataGridView1.Rows(0).Selected = False

        ' When a previous position was saved, scrolls back to PosStart2 and reselects row PosDgv2
        ' after clearing the default first-row selection.
        If Not IsNt(PosDgv2) Then
            DataGridView1.FirstDisplayedScrollingRowIndex = PosStart2
            DataGridView1.Rows(DataGridView1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridView1.Rows(0).Selected = False
            DataGridView1.Rows(PosDgv2).Selected = True

        End If
    End Sub

    ''' <summary>
    ''' Colours and locks columns by position, and the two groupings match exactly. White columns
    ''' 4–10, 13–15 and 21 are editable, and the rest are LightYellow and read-only. The grid must
    ''' have at least 22 columns, or the fixed index loops go out of range.
    ''' </summary>
    Private Sub FormattaDataGridView1()
        With Me.DataGridView1
            For i = 0 To .ColumnCount - 1 Step 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 4 To 10 Step 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 13 To 15 Step 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 21 To 21 Step 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

        End With
        DataGridView1.ReadOnly = False
        With Me.DataGridView1
            For i = 0 To 3 Step 1
                .Columns(i).ReadOnly = True
            Next
            For i = 4 To 10 Step 1
                .Columns(i).ReadOnly = False
            Next
            For i = 11 To 12 Step 1
                .Columns(i).ReadOnly = True
            Next
            For i = 13 To 15 Step 1
                .Columns(i).ReadOnly = False
            Next
            For i = 16 To 20 Step 1
                .Columns(i).ReadOnly = True
            Next
            For i = 21 To 21 Step 1
                .Columns(i).ReadOnly = False
            Next
            For i = 22 To .ColumnCount - 1 Step 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' Validates the bank, batch, total and three dates, asks for confirmation, writes dates to the
    ''' unpresented rows, then asks for a folder and file name and hands the full path to the
    ''' emitter that matches P_Sepa.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim sSql As String

        If IsNt(C_ContoBanca) Then
            Exit Sub
        End If
        If IsNt(Id_Distinta) Then
            Exit Sub
        End If
        ' Recomputes the total so the check below reads current data. A negative total stops the
        ' method and zero passes.
        CalcolaTotale()
        If IsNt(ImportoEmissione1.Text) Then
            Exit Sub
        Else
            If ImportoEmissione1.Text < 0 Then
                Exit Sub
            End If
        End If
        If Not IsDate(TextBox1.Text) Then
            TextBox1.Focus()
            Exit Sub
        End If
        If Not IsDate(TextBox2.Text) Then
            TextBox2.Focus()
            Exit Sub
        End If
        If Not IsDate(TextBox3.Text) Then
            TextBox3.Focus()
            Exit Sub
        End If
        If IsNt(TextBox3.Text) Then
            TextBox3.Focus()
            Exit Sub
        End If
        On Error GoTo ErrParser

        If MsgBox(S_Sicuro() & vbNewLine & "Sarà emessa la distinta di pagamento TEMPORANEA " & vbNewLine & "ed i valori NON saranno contabilizzati!!!", vbQuestion + vbYesNo) = vbNo Then
            Exit Sub
        End If


        Close_rrcd()

        If Not IsNt(TextBox1.Text) Then
            ' Only years up to next year are accepted. With today in year Y, Y+1 passes and Y+2 is
            ' rejected and clears TextBox1.
            If Year(CDate(TextBox1.Text)) > Year(Today) + 1 Then
                MsgBox(S_WrongDate())
                TextBox1.Text = ""
                Exit Sub
            End If

            ' The presentation date goes to DataPresentazione, DataFattura and MaxDataFattura in
            ' both FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva, touching only rows of
            ' this batch not yet presented.
            sSql = "Update FornitoriEmettiPagamenti SET DataPresentazione="
            sSql = sSql & StringaData(TextBox1.Text)
            sql = sSql
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Presentata =0"
            cn.Execute(sql)


            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione="
            sql = sql & StringaData(TextBox1.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Presentata =0"
            cn.Execute(sql)


            '****************************DATA FATTURA*************************************
            sql = "Update FornitoriEmettiPagamenti SET DataFattura="
            sql = sql & StringaData(TextBox1.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Presentata =0"
            cn.Execute(sql)


            sql = "Update PagamentiDistintaDefinitiva  SET DataFattura="
            sql = sql & StringaData(TextBox1.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Presentata =0"
            cn.Execute(sql)

            '**********************ALTRA DATA FATTURA*************************
            sql = "Update FornitoriEmettiPagamenti SET MaxDataFattura="
            sql = sql & StringaData(TextBox1.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Presentata =0"
            cn.Execute(sql)


            sql = "Update PagamentiDistintaDefinitiva  SET MaxDataFattura="
            sql = sql & StringaData(TextBox1.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Presentata =0"
            cn.Execute(sql)


        End If
        ' The value date is written only to SEPA rows marked for issue, whatever P_Sepa is set to.
        If Not IsNt(TextBox3.Text) Then

            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta="
            sql = sql & StringaData(TextBox3.Text)
            sql = sql & vbNewLine & " Where numerodistinta = " & Id_Distinta
            sql += vbNewLine & " AND Sepa = 1"
            sql += vbNewLine & " AND   Emetti =1 "
            sql += vbNewLine & " AND   Presentata =0 "
            cn.Execute(sql)
        End If

        Id_banca = C_ContoBanca
        ProgressBar1.Visible = True
' Reached again when the user cancels the proposed file name or when an error is handled, so the
' folder and name, including the time part, are chosen afresh.
Scegli:
        dirSelected = ScegliFolder.BrowseFolderNew(FolderBrowserDialog1)

        If IsNt(dirSelected) Then
            Exit Sub
        End If

        Stringa = Replace(dirSelected, "\\", "\")
        Dim Denominazione As String = CaricaValoriControlli.CaricaValore("conti", "ContoReport", "idconto", C_ContoBanca)

        ' Dots in the account code become underscores, so the only dot left in the file name is
        ' the one before XML.
        Denominazione = Replace(Denominazione, ".", "_")

        ' The name has the form PREFIX_code_datetime_batch.XML. For example, with code "12_3",
        ' batch 45 and the date parts from the existing comment, the result is "SEPA_12_3_" + year
        ' + "37952_45.XML".
        If P_Sepa Then
            StringaDistinta = "SEPA_"
            StringaDistinta = StringaDistinta & Denominazione & "_"
            ' Date and time parts are joined without zero padding. For example, month 3 and day 7
            ' add "37" after the year, and 9:05:02 adds "952". TextBox2 was checked as a date
            ' before the folder choice.
            StringaDistinta = StringaDistinta & Year(CDate(TextBox2.Text)) & Month(CDate(TextBox2.Text)) & Day(CDate(TextBox2.Text))
            StringaDistinta = StringaDistinta & Hour(Now) & Minute(Now) & Second(Now)
            StringaDistinta = StringaDistinta & "_" & Id_Distinta & ".XML"
        Else
            StringaDistinta = "NONSEPA_"
            StringaDistinta = StringaDistinta & Denominazione & "_"
            StringaDistinta = StringaDistinta & Year(CDate(TextBox2.Text)) & Month(CDate(TextBox2.Text)) & Day(CDate(TextBox2.Text))
            StringaDistinta = StringaDistinta & Hour(Now) & Minute(Now) & Second(Now)
            StringaDistinta = StringaDistinta & "_" & Id_Distinta & ".XML"
        End If

        If MsgBox("Nome Distinta:" & StringaDistinta, vbOKCancel) <> vbOK Then
            GoTo Scegli
        End If

        Dim stringaBPER As String = dirSelected & "\" & StringaDistinta

        ' Both emitters receive the full path, built from dirSelected rather than the cleaned
        ' Stringa.
        If P_Sepa Then
            EmissioneTemp(stringaBPER)
        Else
            EmissioneEsteroTemp(stringaBPER)


        End If

        ProgressBar1.Visible = False
        On Error Resume Next

        Exit Sub
' Any error after the handler was set shows its description and resumes at the folder prompt. A
' failed update or emission therefore loops back to the prompt instead of ending the click.
ErrParser:
        MsgBox(Err.Description)
        Resume Scegli
    End Sub


End Class
