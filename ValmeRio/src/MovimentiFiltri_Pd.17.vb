' Builds reconciliation workbooks and print previews for the selected ledger account group. The
' two export handlers copy the filter selections into the statement fields and open an Excel
' template. They then fill header cells, paste query results built by RSet_Conciliazione, hide
' Excel and save the workbook under a name made from the account and currency. RSet_Conciliazione
' returns SQL text for the period's movements. It can put an opening-balance row per currency in
' front, or keep only unticked movements, and it filters on the same form-level group, site and
' currency values. The exports share the sql field, the MyXl object opened by GetExcel and the
' active sheet, which decides where each Cells write lands.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Bank export: the Movimenti sheet gets every period movement plus an opening row,
    ''' MovimentiNonSpuntati gets only unticked movements, and Conciliazione gets summary cells read
    ''' from the form. If the account, either date or the group is empty, the handler returns with
    ''' no message.
    ''' </summary>
    Private Sub Command24_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command24.Click
        ' Any runtime error stops the export and is reported, so no workbook is saved after a
        ' failed step.
        On Error GoTo ErroreExport
        ' The statement fields are refreshed from the visible filters first, so the workbook
        ' reflects the current selection.
        Conto.Text = DataConti.Text
        DataInizio1.Text = DataInizio.Text
        DataFine1.Text = DataFine.Text
        ValutaEc.Text = DCValute.Text
        SedeEc.Text = ""

        If IsNt(Conto.Text) Then Exit Sub
        If IsNt(DataInizio1.Text) Then Exit Sub
        If IsNt(DataFine1.Text) Then Exit Sub
        If IsNt(C_gruppoMastro) Then Exit Sub

        ' Competence and administrative site names are joined with a space, but a specific site,
        ' when set, replaces both.
        If Not IsNt(C_SedeComp) Then
            SedeEc.Text = DCSedeComp.Text
        End If

        If Not IsNt(C_SedeAmm) Then
            SedeEc.Text = SedeEc.Text & " " & DCSedeAmm.Text
        End If

        If Not IsNt(C_Sede) Then
            SedeEc.Text = DCSede.Text
        End If

        ' With a currency filter, the site label built above is put in front of the currency, so
        ' this step must follow the site steps.
        If Not IsNt(C_Valuta) Then
            ValutaEc.Text = SedeEc.Text & " " & DCValute.Text
        End If

        ' F_DataEsercizio gives the date that RSet_Conciliazione uses to start the opening-balance
        ' window.
        Dim MyData As DateTime = F_DataEsercizio()
        Dim dataInizioObj As Date, dataFineObj As Date


        ' CDate parses by the current culture; text it cannot read raises an error and jumps to
        ' ErroreExport.
        dataInizioObj = CDate(DataInizio1.Text)
        dataFineObj = CDate(DataFine1.Text)


        Dim MioLIbroG As String
        Dim RSet As String
        Dim stringa As String

        stringa = NomeFolderTemp & "\ConciliazioneBanche.xlsx"

        GetExcel(stringa)
        MyXl.Application.Visible = True

        ' Cells writes go to whichever sheet is active, so the sheet must be selected here or
        ' through FocusSheet before its header is written.
        MyXl.Application.Worksheets("Movimenti").Select()
        sql = ""
        MyXl.Application.Cells(1, 2).Value = CaricaValore("gruppicoge", "Budgetitem", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(1, 3).Value = CaricaValore("gruppicoge", "Dettagli", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(2, 3).Value = "From " & DataInizio1.Text & " to " & DataFine1.Text

        ' True asks for the opening row; rows are pasted from A5, below the header cells.
        RSet = RSet_Conciliazione(True, dataInizioObj, dataFineObj, MyData)
        ExportRsetInXls("A5", RSet)

        FocusSheet("MovimentiNonSpuntati")


        MyXl.Application.Cells(1, 2).Value = CaricaValore("gruppicoge", "Budgetitem", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(1, 3).Value = CaricaValore("gruppicoge", "Dettagli", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(2, 3).Value = "From " & DataInizio1.Text & " to " & DataFine1.Text

        ' False drops the opening row and every ticked movement, leaving the ones still to be
        ' matched.
        RSet = RSet_Conciliazione(False, dataInizioObj, dataFineObj, MyData)
        ExportRsetInXls("A5", RSet)


        FocusSheet("Conciliazione")

        MyXl.Application.Cells(2, 2).Value = Conto.Text

        MyXl.Application.Cells(4, 2).Value = DataFine1.Text

        MyXl.Application.Cells(4, 2).Value = DataFine1.Text

        MyXl.Application.Cells(5, 2).Value = ValutaEc.Text

        MyXl.Application.Cells(6, 2).Value = SedeEc.Text

        ' The final balance typed by the user, formatted on Enter by SaldoFinale_KeyPress, goes to
        ' D10.
        MyXl.Application.Cells(10, 4).Value = SaldoFinale.Text

        MyXl.Application.Visible = False
        ' Controlla_stringa receives at most the first 40 characters of the account.
        MioLIbroG = "Reconciliation_" & Controlla_stringa(Mid(Conto.Text, 1, 40))

        ' The currency label is added with no separator, straight after the account text.
        If Not IsNt(ValutaEc.Text) Then
            MioLIbroG = MioLIbroG & ValutaEc.Text
        End If

        SalvaXls(MioLIbroG)
        Exit Sub
ErroreExport:
        MsgBox("Export stopped: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Returns SQL text, not data. SiNo True may put an opening-balance row in front; SiNo False
    ''' keeps only unticked movements. The function resets and builds the shared sql field.
    ''' </summary>
    Private Function RSet_Conciliazione(ByVal SiNo As Boolean, ByVal DateStart As DateTime, ByVal DateEnd As DateTime, ByVal DataCo As DateTime) As String
    Dim datacon As DateTime

        sql = ""

        If Not SiNo Then GoTo noInizio

        ' Window start: DataCo, or 1 January of DateStart's year when DateStart comes before
        ' DataCo. If the start equals DateStart, there is no earlier span and the opening row is
        ' skipped; for example, a DateStart of 1 January that falls before DataCo skips it.
        datacon = DataCo
        If DateStart < datacon Then datacon = DateSerial(Year(DateStart), 1, 1)
        If datacon = DateStart Then GoTo noInizio

        ' Because of UNION ALL, these columns must match the eight detail columns in count and
        ' order. Grouping by currency gives one opening row per currency.
        sql = "SELECT  "
        sql = sql & StringaData(DateStart) & " as DataTransazione "
        sql = sql & vbCrLf & ",' '  "
        sql = sql & vbCrLf & ", 'From previous period'"
        sql = sql & vbCrLf & ",'' "
        sql = sql & vbCrLf & ", CAST(0 AS BIT) as Spunta "
        sql = sql & vbCrLf & ", Valute.Descrizione "
        sql = sql & vbCrLf & ", Sum(P.ImportoDepositi) AS Debit"
        sql = sql & vbCrLf & ", Sum(P.ImportoPrelievi) AS Credit"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Partitadoppia AS P   "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "

        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (P.idgruppo=" & C_gruppoMastro & ")"

        sql = sql & vbCrLf & "  and  "
        ' The sums cover datacon up to the bound MaggioreStringaData gives for DateStart.
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(datacon) & " And " & MaggioreStringaData(DateStart) & ")"

        ' These are the same filters as the detail part, so the opening totals and the movements
        ' cover the same records.
        If Not IsNt(C_SedeComp) Then
            sql = sql & vbCrLf & "  and  " & "(idsedecompetenza =" & C_SedeComp & ")"
        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  and  " & "(idsedeamm =" & C_SedeAmm & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and  " & "(idsede =" & C_Sede & ")"
        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and  " & "(idValuta =" & C_Valuta & ")"
        End If
        sql = sql + vbCrLf & " GROUP BY  Valute.Descrizione  "
        sql = sql & vbCrLf & " union all "
noInizio:

        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & "  P.DataTransazione "
        ' The movement number is cast to eight characters and the city is added. COALESCE keeps
        ' the number when the left join finds no site, since + with NULL yields NULL.
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + COALESCE(elencosedi.Città, '') As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  CAST(P.Spunta AS BIT) as Spunta "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Partitadoppia AS P   "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "

        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (P.idgruppo=" & C_gruppoMastro & ")"

        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DateStart) & " And " & StringaData(DateEnd) & ")"

        If Not SiNo Then
            ' The ticked flag may be stored as 1 or -1; both count as ticked and are excluded.
            sql = sql & vbCrLf & " AND NOT (P.Spunta = 1 or P.spunta = -1)"
        End If
        If Not IsNt(C_SedeComp) Then
            sql = sql & vbCrLf & "  and  " & "(idsedecompetenza =" & C_SedeComp & ")"
        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  and  " & "(idsedeamm =" & C_SedeAmm & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and  " & "(idsede =" & C_Sede & ")"
        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and  " & "(idValuta =" & C_Valuta & ")"
        End If
        ' This ORDER BY sorts the whole union, and the DataTransazione alias places the opening
        ' row among the movements by date.
        sql = sql + " order by datatransazione"
        Return sql
    End Function

    ''' <summary>
    ''' On Enter the key is swallowed and the text is normalised through ControllaVirgola, then
    ''' shown with two decimals. Non-numeric text such as "abc" becomes 0 with two decimals.
    ''' </summary>
    Private Sub SaldoFinale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SaldoFinale.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            e.Handled = True
            If IsNumeric(SaldoFinale.Text) Then
                Dim k As String = SaldoFinale.Text

                ControllaVirgola(k)
                SaldoFinale.Text = FormatNumber(k, 2)
            Else
                SaldoFinale.Text = FormatNumber(0, 2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cash export: it follows the bank export but uses the ConciliazioneCasse template and has no
    ''' unticked-movements sheet. Under On Error Resume Next, a failing statement is passed over and
    ''' the next one runs.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        Conto.Text = DataConti.Text
        DataInizio1.Text = DataInizio.Text
        DataFine1.Text = DataFine.Text
        ValutaEc.Text = DCValute.Text
        SedeEc.Text = ""

        If IsNt(Conto.Text) Then Exit Sub
        If IsNt(DataInizio1.Text) Then Exit Sub
        If IsNt(DataFine1.Text) Then Exit Sub
        If IsNt(C_gruppoMastro) Then Exit Sub
        If Not IsNt(C_SedeComp) Then
            SedeEc.Text = DCSedeComp.Text
        End If

        If Not IsNt(C_SedeAmm) Then
            SedeEc.Text = SedeEc.Text & " " & DCSedeAmm.Text
        End If
        If Not IsNt(C_Sede) Then
            SedeEc.Text = DCSede.Text
        End If
        If Not IsNt(C_Valuta) Then
            ValutaEc.Text = SedeEc.Text & " " & DCValute.Text
        End If

        Dim MyData As DateTime = F_DataEsercizio()
        Dim dataInizioObj As Date, dataFineObj As Date


        dataInizioObj = CDate(DataInizio1.Text)
        dataFineObj = CDate(DataFine1.Text)


        Dim MioLIbroG As String
        Dim RSet As String
        Dim stringa As String

        stringa = NomeFolderTemp & "\ConciliazioneCasse.xlsx"

        GetExcel(stringa)
        MyXl.Application.Visible = True

        MyXl.Application.Worksheets("Movimenti").Select()
        sql = ""
        MyXl.Application.Cells(1, 2).Value = CaricaValore("gruppicoge", "Budgetitem", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(1, 3).Value = CaricaValore("gruppicoge", "Dettagli", "Idgruppo", C_gruppoMastro)

        MyXl.Application.Cells(2, 3).Value = "From " & DataInizio1.Text & " to " & DataFine1.Text

        ' Only the full movement list, with its opening row, is exported here.
        RSet = RSet_Conciliazione(True, dataInizioObj, dataFineObj, MyData)
        ExportRsetInXls("A5", RSet)

        FocusSheet("Conciliazione")

        MyXl.Application.Cells(2, 2).Value = Conto.Text
        MyXl.Application.Cells(4, 2).Value = DataFine1.Text

        MyXl.Application.Cells(4, 2).Value = DataFine1.Text

        MyXl.Application.Cells(5, 2).Value = ValutaEc.Text

        MyXl.Application.Cells(6, 2).Value = SedeEc.Text

        MyXl.Application.Cells(10, 4).Value = SaldoFinale.Text

        MyXl.Application.Visible = False
        MioLIbroG = "Reconciliation_" & Controlla_stringa(Mid(Conto.Text, 1, 40))

        If Not IsNt(ValutaEc.Text) Then
            MioLIbroG = MioLIbroG & ValutaEc.Text
        End If

        SalvaXls(MioLIbroG)
    End Sub

    ''' <summary>
    ''' Shows PrintDG bound to the same data source as one of the form's grids.
    ''' </summary>
    Private Sub PrintDgBotton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintDgBotton.Click
        Dim myTitolo As String
        ' Unchecked prints DataGrid1 as account balances, capped at 65000 rows. Checked prints
        ' DataGrid2 as the account ledger, capped at 80000 rows.
        If Check13.CheckState <> CheckState.Checked Then


            If DataGrid1 Is Nothing Then
                MsgBox("Error - Datagrid is Nothing")
                GoTo uscita
            End If


            ' Printing needs a non-empty StringaExportDataGrid1; otherwise the handler leaves
            ' without a message.
            If IsNt(StringaExportDataGrid1) Then GoTo uscita
            If DataGrid1.RowCount > 65000 Then
                MsgBox("Rows exceed max allowed by excel, please apply some filters")
                GoTo uscita
            End If

            ' The title is the heading and today's date, then a line break. When a start date is
            ' filled, " Between <start> And <end>" follows.
            myTitolo = "Account Balances - " & Today & vbCrLf
            If Not IsNt(DataInizio.Text) Then
                myTitolo = myTitolo & " Between " & DataInizio.Text & " And " & DataFine.Text
            End If

            PrintDG.Show()
            PrintDG.Titolo.Text = myTitolo
            PrintDG.DGridPrint.InitializeLifetimeService()
            PrintDG.DGridPrint.ReadOnly = False
            ' The preview shares the grid's data source. Each column's font is set only when a
            ' source is bound, then columns and rows are resized to fit.
            PrintDG.DGridPrint.DataSource = DataGrid1.DataSource

            If PrintDG.DGridPrint.DataSource IsNot Nothing Then
                For Each col As DataGridViewColumn In PrintDG.DGridPrint.Columns
                    col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
                Next
            End If

            PrintDG.DGridPrint.AutoResizeColumns()
            PrintDG.DGridPrint.AutoResizeRows()
        Else
            ' The ledger branch checks the export string before the grid, and exits directly
            ' instead of through uscita, with the same effect.
            If IsNt(StringaExportDataGrid2) Then
                Exit Sub
            Else
                If DataGrid2 Is Nothing Then Exit Sub

                If DataGrid2.RowCount > 80000 Then
                    MsgBox("Rows exceed max allowed, please apply some filters")
                    GoTo uscita
                End If
                myTitolo = "Ledger of Account  - " & Today & vbCrLf
                If Not IsNt(DataInizio.Text) Then
                    myTitolo = myTitolo & " Between " & DataInizio.Text & " And " & DataFine.Text
                End If

                PrintDG.Show()
                PrintDG.Titolo.Text = myTitolo
                PrintDG.DGridPrint.InitializeLifetimeService()
                PrintDG.DGridPrint.ReadOnly = False


                PrintDG.DGridPrint.DataSource = DataGrid2.DataSource

                If PrintDG.DGridPrint.DataSource IsNot Nothing Then
                    For Each col As DataGridViewColumn In PrintDG.DGridPrint.Columns
                        col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
                    Next
                End If
                PrintDG.DGridPrint.AutoResizeColumns()
                PrintDG.DGridPrint.AutoResizeRows()
            End If
        End If

        Exit Sub
' Common silent exit for the checks above.
uscita:


    End Sub

End Class
