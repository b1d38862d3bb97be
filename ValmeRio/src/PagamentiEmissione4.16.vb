' Loads manual payment rows (Manuale = 2) from FornitoriPreparaPagamentiManServer into an
' editable, filterable grid, and lets the user set the presentation, invoice and value dates for
' one distinta. Ridimensiona builds the query from the shared sql variable and the optional
' C_BancaFiltra and Id_Distinta filters, reads it through cs into Elenco, binds the grid, then
' calls FormattaDataGrid1 and sizes the columns by position. The TextBox1 key handler writes the
' dates back through cn to FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva, only for rows
' not yet presented, and then calls CalcolaTotali. Column positions in the SELECT list drive every
' later index, so the query, the sizing code and FormattaDataGrid1 must change together.
Imports ADODB
Imports System.Data.DataTable
Imports System.Data.Common
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    ''' <summary>
    ''' Rebuilds the whole grid from the database and restores the saved scroll and selection. On
    ''' Error Resume Next covers the entire procedure, so a failing statement, such as an index past
    ''' the last column, is skipped and the next one runs.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        ' The SELECT order sets the grid column index: Sepa is 0, Emetti 1, ContoReport 8,
        ' DataPresentazione 11, ImportoPagamento 15, TassoC 16, ImportoPagamentoVal 17,
        ' Intestatario 19, ISOIban 24, Iban 25, PagInEuro 35, and the Id columns follow.
        sql = "  SELECT"
        sql = sql & vbCrLf & "  FEPT.Sepa  "
        sql = sql & vbCrLf & "   ,FEPT.Emetti  "
        sql = sql & vbCrLf & "  , FEPT.Estero  "
        sql = sql & vbCrLf & "  , FEPT.CodiceSia  "
        sql = sql & vbCrLf & "  , FEPT.MioIBAN  "
        sql = sql & vbCrLf & "  , FEPT.MioAbi  "
        sql = sql & vbCrLf & "  , FEPT.MioCab  "
        sql = sql & vbCrLf & "  , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & "  , C.ContoReport "
        sql = sql & vbCrLf & "  , C.NomeConto  "
        sql = sql & vbCrLf & "  , P.Titolobreve "
        sql = sql & vbCrLf & "  , FEPT.DataPresentazione  "
        sql = sql & vbCrLf & "  , FEPT.Utente  "
        sql = sql & vbCrLf & "  , FEPT.Description  "
        sql = sql & vbCrLf & "  , V.Descrizione"
        sql = sql & vbCrLf & "  , FEPT.ImportoPagamento  "
        sql = sql & vbCrLf & "  , FEPT.TassoC  "
        sql = sql & vbCrLf & "  , FEPT.ImportoPagamentoVal  "
        sql = sql & vbCrLf & "  , FEPT.ImportoPagatoVal  "
        sql = sql & vbCrLf & "  , FEPT.Intestatario"
        sql = sql & vbCrLf & "  , FEPT.Indirizzo  "
        sql = sql & vbCrLf & "  , FEPT.Città  "
        sql = sql & vbCrLf & "  , FEPT.StatoOProvincia  "
        sql = sql & vbCrLf & "  , FEPT.CAP  "
        sql = sql & vbCrLf & "  , S.ISOIban"
        sql = sql & vbCrLf & "  , FEPT.Iban  "
        sql = sql & vbCrLf & "  , FEPT.ABI  "
        sql = sql & vbCrLf & "  , FEPT.Cab  "
        sql = sql & vbCrLf & "  , FEPT.CCorrente  "
        sql = sql & vbCrLf & "  , FEPT.Cin  "
        sql = sql & vbCrLf & "  , FEPT.SWIFT  "
        sql = sql & vbCrLf & "  , FEPT.Banca  "
        sql = sql & vbCrLf & "  , FEPT.Sportello  "
        sql = sql & vbCrLf & "  , FEPT.Codicefiscale  "
        sql = sql & vbCrLf & "  , FEPT.PartitaIva  "
        sql = sql & vbCrLf & "  , FEPT.PagInEuro  "
        sql = sql & vbCrLf & "  , FEPT.Pagato  "
        sql = sql & vbCrLf & "  , FEPT.Presentata  "
        sql = sql & vbCrLf & "  , FEPT.Manuale  "
        sql = sql & vbCrLf & "  , FEPT.NumeroTransazione  "
        sql = sql & vbCrLf & "  , FEPT.IdSede  "
        sql = sql & vbCrLf & "  , FEPT.IDBanca  "
        sql = sql & vbCrLf & "  , FEPT.IdSedeCompetenza  "
        sql = sql & vbCrLf & "  , FEPT.IdContoD  "
        sql = sql & vbCrLf & "  , FEPT.IdContoF  "
        sql = sql & vbCrLf & "  , FEPT.IdScadenziario  "
        sql = sql & vbCrLf & "  , FEPT.Iddebito  "
        sql = sql & vbCrLf & "  , FEPT.idTransazione  "
        sql = sql & vbCrLf & "  , FEPT.idprogettoRendiconto  "
        sql = sql & vbCrLf & "  , FEPT.IdValuta"
        sql = sql & vbCrLf & "  , FEPT.IdValutaOr"
        sql = sql & vbCrLf & "  , FEPT.IdFornitore"
        sql = sql & vbCrLf & "  , FEPT.IdNum  "
        sql = sql & vbCrLf & "  , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & "  , FEPT.NumeroPagamento  "
        sql = sql & vbCrLf & "  , FEPT.IdStato  "
        sql = sql & vbCrLf & "  FROM"
        sql = sql & vbCrLf & "  FornitoriPreparaPagamentiManServer FEPT"
        sql = sql & vbCrLf & "  Left JOIN Conti C ON C.IdConto = FEPT.IdContoD  "
        sql = sql & vbCrLf & "  Left Join Progetti P On P.Id=FEPT.idprogettorendiconto"
        sql = sql & vbCrLf & "  Left Join Valute V on V.ID = FEPT.IdValuta"
        sql = sql & vbCrLf & " LEFT JOIN stati AS S ON FEPT.IdStato = S.IdStato"
        sql = sql & vbCrLf & " WHERE FEPT.Manuale  = 2 "

        ' Each filter is added only when IsNt returns False for it, and its value is joined into
        ' the text without quotes, so it must already be a valid SQL literal.
        If IsNt(C_BancaFiltra) = False Then
            sql = sql & vbCrLf & "AND FEPT.IDBanca = " & C_BancaFiltra
        End If

        If IsNt(Id_Distinta) = False Then
            sql = sql & vbCrLf & "AND FEPT.NumeroDistinta = " & Id_Distinta
        End If

        ' Sorting by debit account and own bank coordinates first keeps the rows that share the
        ' same paying account together, then groups them by beneficiary bank and distinta.
        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "   C.ContoReport "
        sql = sql & vbCrLf & "  , FEPT.MioAbi  "
        sql = sql & vbCrLf & "  , FEPT.MioCab  "
        sql = sql & vbCrLf & "  , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & "  , FEPT.Iban  "
        sql = sql & vbCrLf & "  , FEPT.Swift  "
        sql = sql & vbCrLf & "  , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & "  , FEPT.Intestatario  "
        sql = sql & vbCrLf & "  , P.Titolobreve"
        Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' The final query text is kept in StringaExportDataGrid1 so that other code can run the
        ' same query again.
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        ' Load replaces the table contents with every row the reader returns, and the grid then
        ' builds one column per field.
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim source As New BindingSource(Elenco, Nothing)
        With DataGrid1
            DataGrid1.ReadOnly = False
            DataGrid1.DataSource = source
            If DataGrid1.DataSource IsNot Nothing Then
                For Each column As DataGridViewColumn In DataGrid1.Columns
                    '-----filtro
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell) ' Aggiungo un riferimento  
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next
            End If

            .RowTemplate.ReadOnly = False
            .RowTemplate.Height = 19
        End With
        ' The connection is closed once the data sits in Elenco, because the grid works from the
        ' in-memory table from here on.
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = False
        ' Must follow the binding, because the columns it styles exist only after DataSource is
        ' set.
        FormattaDataGrid1()
        DataGrid1.Columns(0).Width = 50
        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(7).Visible = False
        DataGrid1.Columns(8).Width = 80
        DataGrid1.Columns(9).Width = 150
        DataGrid1.Columns(10).Width = 150
        DataGrid1.Columns(11).Width = 70
        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).Width = 150
        DataGrid1.Columns(14).Width = 50
        DataGrid1.Columns(15).Width = 70
        DataGrid1.Columns(16).Width = 50
        DataGrid1.Columns(17).Width = 50
        DataGrid1.Columns(18).Visible = False
        DataGrid1.Columns(19).Width = 180
        DataGrid1.Columns(20).Visible = False
        DataGrid1.Columns(21).Width = 150
        DataGrid1.Columns(22).Visible = False
        DataGrid1.Columns(23).Visible = False
        DataGrid1.Columns(24).Width = 50
        DataGrid1.Columns(25).Width = 180
        DataGrid1.Columns(26).Visible = False
        DataGrid1.Columns(27).Visible = False
        DataGrid1.Columns(28).Width = 100
        DataGrid1.Columns(29).Visible = False
        DataGrid1.Columns(30).Width = 80
        DataGrid1.Columns(31).Width = 120
        DataGrid1.Columns(32).Width = 120
        DataGrid1.Columns(33).Width = 120
        DataGrid1.Columns(34).Visible = False
        DataGrid1.Columns(35).Width = 50
        DataGrid1.Columns(36).Visible = False
        DataGrid1.Columns(0).HeaderText = "Sepa"
        DataGrid1.Columns(1).HeaderText = "Emetti"
        DataGrid1.Columns(8).HeaderText = "Banca D"
        DataGrid1.Columns(9).HeaderText = "Banca Debito"
        DataGrid1.Columns(10).HeaderText = "Progetto"
        DataGrid1.Columns(11).HeaderText = "Data Pres."
        DataGrid1.Columns(13).HeaderText = "Descrizione Movimento"
        DataGrid1.Columns(14).HeaderText = "Val."
        DataGrid1.Columns(15).HeaderText = "Importo Invio"
        DataGrid1.Columns(16).HeaderText = "Tasso C"
        DataGrid1.Columns(17).HeaderText = "Impo.Invio Val"
        DataGrid1.Columns(19).HeaderText = "Intestatario"
        DataGrid1.Columns(20).HeaderText = "Indirizzo"
        DataGrid1.Columns(21).HeaderText = "Città"
        DataGrid1.Columns(22).HeaderText = "Prov"
        DataGrid1.Columns(23).HeaderText = "CAP"
        DataGrid1.Columns(24).HeaderText = "ISO Stato"
        DataGrid1.Columns(25).HeaderText = "Iban"
        DataGrid1.Columns(28).HeaderText = "C Corrente"
        ' Hides PagInEuro and all the fields after it, so the width of 50 given to column 35 above
        ' has no visible effect.
        For i = 35 To DataGrid1.ColumnCount - 1
            DataGrid1.Columns(i).Visible = False
        Next
        ' Columns 15 and 17 are amounts shown with two decimals (1234.5 shows as 1,234.50). Column
        ' 16 is the rate, shown with four decimals (1.2 shows as 1.2000).
        For i = 15 To 15
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 16 To 16
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 60
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next
        For i = 17 To 17
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        On Error Resume Next
        ' When the grid is empty, Rows(0) throws, and Resume Next moves on to the next statement.
        DataGrid1.Rows(0).Selected = False
        ' Restores the view saved in PosStart1 (first visible row) and PosDgv1 (selected row).
        ' Clearing the selection on the first visible row and on row 0 leaves only PosDgv1
        ' highlighted.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Colours columns and sets which can be edited, by position. The white ranges match the
    ''' editable ranges set below (1, 11-13, 19-23, 25-34), plus column 35, which Ridimensiona
    ''' hides. If the grid has fewer columns than an index used here, the exception ends this
    ''' procedure, and the caller's Resume Next carries on.
    ''' </summary>
    Private Sub FormattaDataGrid1()
        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 11 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 11 To 13
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 19 To 23
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 25 To 35
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With
        DataGrid1.ReadOnly = False
        With DataGrid1
            ' Both columns are first set read-only, then column 1 (Emetti) is reopened, so only
            ' Sepa stays locked.
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next
            For i = 1 To 1
                .Columns(i).ReadOnly = False
            Next

            For i = 2 To 10
                .Columns(i).ReadOnly = True
            Next


            For i = 11 To 13
                .Columns(i).ReadOnly = False
            Next

            For i = 14 To 18
                .Columns(i).ReadOnly = True
            Next

            For i = 19 To 23
                .Columns(i).ReadOnly = False
            Next
            For i = 24 To 24
                .Columns(i).ReadOnly = True
            Next
            For i = 25 To 34
                .Columns(i).ReadOnly = False
            Next

            ' PagInEuro and every Id or flag column after it stay read-only.
            For i = 35 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets the next typed date replace the old one.
    ''' </summary>
    Private Sub TextBox1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox1.Enter
        With TextBox1
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' On Enter or Tab, validates the presentation date and writes it, and the value date from
    ''' TextBox3, to every not-yet-presented row of the current distinta.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        ' Without a distinta number the WHERE clauses below would have nothing to match, so
        ' keystrokes pass through unchanged.
        If IsNt(Id_Distinta) Then Exit Sub
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Marking the key handled stops Enter or Tab from being processed further by the text
            ' box.
            eventArgs.Handled = True
            Val_Data = TextBox1.Text
            ' Formatta_data receives the typed text in Val_Data and its result in Valida. When the
            ' date is rejected, the text is selected and focus stays here, so nothing is written.
            Formatta_data(Val_Data, Valida)
            If Not Valida Then
                TextBox1.SelectionStart = 0
                TextBox1.SelectionLength = Len(TextBox1.Text)
                TextBox1.Focus()
                Exit Sub
            Else
                TextBox1.Text = Val_Data
            End If
            ' From here on, any error, such as CDate failing or an UPDATE failing, jumps to
            ' Exit_Err and shows its message.
            On Error GoTo Exit_Err
            ' An empty presentation date skips the four presentation and invoice updates, but the
            ' value date is still processed.
            If IsNt(TextBox1.Text) Then GoTo FineData

            ' Rejects only years beyond next year. If the current year is Y, a date in Y+1 is
            ' accepted and one in Y+2 is refused before any update runs.
            If Year(CDate(TextBox1.Text)) > Year(Today) + 1 Then
                MsgBox(S_WrongDate)
                TextBox1.Text = ""
                Exit Sub
            End If
            ' The same date becomes both DataPresentazione and DataFattura in both tables.
            ' Presentata = 0 leaves rows that are already presented unchanged.
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" _
                                                                           & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" _
                                              & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
            sql = "Update FornitoriEmettiPagamenti SET DataFattura=" _
                                             & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)
            sql = "Update PagamentiDistintaDefinitiva  SET DataFattura=" _
                                            & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata =0"
            cn.Execute(sql)

' If this year check fails, the presentation updates above have already run. Exiting skips only
' the value-date updates, the totals and the button enabling.
FineData:

            If IsNt(TextBox3.Text) = False Then
                If Year(CDate(TextBox3.Text)) > Year(Today) + 1 Then
                    MsgBox(S_WrongDate)
                    TextBox3.Text = ""
                    Exit Sub
                End If
                sql = "Update FornitoriEmettiPagamenti SET DataValuta=" _
                                                     & StringaData(TextBox3.Text)
                sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                sql = sql & vbCrLf & " AND Presentata =0"
                ' Runs after the presentation update, so it compares against the new
                ' DataPresentazione. With a presentation date of day D, a row whose value date is
                ' D-3 gets TextBox3's date, while one with D+2 keeps its own. Rows with a NULL
                ' DataValuta fail the comparison and are left unchanged.
                sql = sql & vbCrLf & " AND DataValuta <DataPresentazione"
                cn.Execute(sql)

                sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" _
                                                                     & StringaData(TextBox3.Text)
                sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
                sql = sql & vbCrLf & " AND Presentata =0"
                sql = sql & vbCrLf & " AND DataValuta <DataPresentazione"
                cn.Execute(sql)

            End If
            ' The totals are recalculated only after a successful write, and then the two buttons
            ' are enabled.
            CalcolaTotali()
            Command2.Enabled = True
            Button1.Enabled = True
            TextBox1.Focus()
        End If
        ' Stops the normal path from falling into the error handler below.
        Exit Sub
Exit_Err:
        MsgBox(Err.Description)

    End Sub


    ''' <summary>
    ''' Same select-all-on-entry behaviour as TextBox1, for the value date.
    ''' </summary>
    Private Sub TextBox3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox3.Enter
        With TextBox3
            .Select(0, Len(.Text))
        End With
    End Sub


End Class
