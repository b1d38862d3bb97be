' Loads the summary view and the check view of the allocation-movements form from SQL Server. Each
' load rebuilds a query over PartitaDoppiaRipartizioni joined to partitadoppia, keeping only
' accounts whose idmastro is 1 or 4. Both methods first switch which grid and button are visible,
' then append filters read from the form's text boxes and fields. They load the result into the
' shared Elenco table through the shared sql, cs and Command fields, then bind, format, translate
' and total the grid. Each keeps its SQL text in StringaExportDataGrid1 and finally reapplies the
' scroll and row positions held in PosStart1 and PosDgv1.
Imports System.Data
Imports System.Data.SqlClient
Partial Class Movimenti_Ripartizione2
    Inherits System.Windows.Forms.Form

    Private Sub RidimensionaRiassunto()
        ' With On Error Resume Next, any failing step is skipped and the method carries on, such
        ' as a column index that does not exist or Rows(0) on an empty result. The grid may then
        ' be left partly formatted instead of an exception reaching the caller.
        On Error Resume Next
        ' Only the summary grid and Button3 stay visible. RidimensionaControllo does the reverse
        ' for DataGridContollo and Command1, and both hide DataGridDett and Button2.
        DataGridContollo.Visible = False
        Command1.Visible = False
        DataGridDett.Visible = False
        Button2.Visible = False
        DataGridRiassunto.Visible = True
        Button3.Visible = True

        ' The first eleven selected columns are the visible ones, with the four sums at positions
        ' 7 to 10. Everything after them (ids and the two original amounts) is hidden further
        ' down, so inserting a column before position 11 shifts every width and header set by
        ' index.
        sql = "SELECT"
        sql = sql & vbCrLf & " TOP 100 PERCENT"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " elencosedi_1.Città AS SedeOrigine,"
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " partitadoppia.NumeroTransazione,"
        sql = sql & vbCrLf & " elencosedi.Città,"
        sql = sql & vbCrLf & " partitadoppia.DataTransazione,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi) AS Dare,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoPrelievi) AS Avere,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi) AS DareEuro,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroPrelievi) AS AvereEuro,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & " partitadoppia.IdProgetto,"
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & " partitadoppia.IdValuta,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & " partitadoppia.IdValuta,"
        ' These correlated subqueries give each row the balance of its origin transaction:
        ' deposits minus withdrawals of the origin rows at the origin office on mastro 1 or 4
        ' accounts, once in currency and once in euro. For example, origin rows with a 1,000
        ' deposit and a 200 withdrawal give ImportoOriginale 800 on every allocation row of that
        ' origin.
        sql = sql & vbCrLf & "     (SELECT     SUM(Importodepositi - importoprelievi) AS Saldo"
        sql = sql & vbCrLf & "       FROM          partitadoppia P INNER JOIN"
        sql = sql & vbCrLf & "        conti C ON C.idconto = p.idconto"
        sql = sql & vbCrLf & "       WHERE      P.numerotransazione = PartitaDoppiaRipartizioni.numerotransazioneorigine AND p.idsede = PartitaDoppiaRipartizioni.idsedeorigine and "
        sql = sql & vbCrLf & "        (c.idmastro = 1 OR"
        sql = sql & vbCrLf & "        c.idmastro = 4)) AS ImportoOriginale,"
        sql = sql & vbCrLf & "     (SELECT     SUM(eurodepositi - europrelievi) AS Saldo"
        sql = sql & vbCrLf & "       FROM          partitadoppia P INNER JOIN"
        sql = sql & vbCrLf & "        conti C ON C.idconto = p.idconto"
        sql = sql & vbCrLf & "       WHERE      P.numerotransazione = PartitaDoppiaRipartizioni.numerotransazioneorigine AND p.idsede = PartitaDoppiaRipartizioni.idsedeorigine and "
        sql = sql & vbCrLf & "        (c.idmastro = 1 OR"
        sql = sql & vbCrLf & "        c.idmastro = 4)) AS EuroOriginale"
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni"
        ' Allocations are matched to partitadoppia on both transaction number and office. Joining
        ' on the number alone would also pull in rows of other offices that carry the same number.
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione and "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
        sql = sql & vbCrLf & " INNER JOIN elencosedi ON partitadoppia.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " INNER JOIN conti ON conti.Idconto = partitadoppia.Idconto"
        ' This inner join drops rows whose idprogettorendiconto has no matching project, so they
        ' never reach the summary. The check view does not join progetti and still counts them.
        sql = sql & vbCrLf & " INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " INNER JOIN elencosedi elencosedi_1 ON PartitaDoppiaRipartizioni.IdSedeOrigine = elencosedi_1.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute ON partitadoppia.IdValuta = valute.Id"
        ' The base query already holds a WHERE clause, so every optional filter below starts with
        ' "and". The InStr tests further down find "Where" and take their "and" branch.
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "    (conti.idmastro = 1 OR  conti.idmastro = 4)"


        ' Val reads the leading number of the typed text and drops what follows, so "125a" filters
        ' on 125.
        If Not IsNt(Numerotransazione.Text) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.NumeroTransazioneOrigine=" & Val(Numerotransazione.Text)
        End If
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.idsedeorigine=" & C_Sede
        End If
        ' A closed range needs DataInizio to parse as a date and DataFine to be non-empty.
        ' Otherwise one open bound is used, taken from DataFine if it is filled and from
        ' DataInizio only when DataFine is empty.
        If IsDate(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione between "
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            Dim LaData As Date
            Dim LaData2 As String
            If Not IsNt(DataFine.Text) Then
                LaData = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                ' DateSerial rolls an out-of-range day into the next month, so a DataFine on the
                ' last day of a month gives the first of the next month. The strict "<" against
                ' that day keeps every time of day on DataFine itself.
                LaData2 = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                If InStr(1, sql, "Where") = 0 Then
                    sql = sql & vbCrLf & "  where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                sql = sql & vbCrLf & " partitadoppia.DataTransazione < "
                ' CONVERT style 102 is the ANSI year-first format, which matches the unpadded
                ' year-month-day literal built from LaData2's parts.
                sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                sql = sql & CStr(Year(LaData2)) & "-"
                sql = sql & CStr(Month(LaData2)) & "-"
                sql = sql & CStr(Day(LaData2)) & "', 102)"

            Else
                If Not IsNt(DataInizio.Text) Then
                    LaData = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    ' Day minus one rolls back across a month start in the same way, so day 1
                    ' becomes the last day of the previous month. The strict ">" against that day
                    ' then lets rows dated on DataInizio through.
                    LaData2 = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    If InStr(1, sql, "Where") = 0 Then
                        sql = sql & vbCrLf & "  where "
                    Else
                        sql = sql & vbCrLf & " and "
                    End If
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione > "
                    sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                    sql = sql & CStr(Year(LaData2)) & "-"
                    sql = sql & CStr(Month(LaData2)) & "-"
                    sql = sql & CStr(Day(LaData2)) & "', 102)"
                End If
            End If
        End If

        ' The filter on one origin transaction at one origin office is applied only when both
        ' N_transizione and Sede_Passaggio are set. Either value alone is ignored.
        If Not IsNt(N_transizione) And Not IsNt(Sede_Passaggio) Then
            sql = sql & vbCrLf & " and "

            sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine = " & N_transizione
            sql = sql & vbCrLf & " and PartitaDoppiaRipartizioni.IdSedeOrigine = " & Sede_Passaggio
        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and  partitadoppia.idValuta = " & C_Valuta
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  partitadoppia.idprogettorendiconto = " & C_Progetto
        End If

        ' Grouping repeats every non-aggregated select column, so each summary row is one
        ' allocated transaction at one office, project, date and currency. The id columns listed
        ' twice in the select need only one entry here.
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " elencosedi_1.Città,"
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " partitadoppia.NumeroTransazione,"
        sql = sql & vbCrLf & " elencosedi.Città,"
        sql = sql & vbCrLf & " partitadoppia.DataTransazione,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & " partitadoppia.IdProgetto,"
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " partitadoppia.IdValuta"
        ' Ordering by origin number, then origin office, keeps all allocations of the same origin
        ' next to each other.
        sql = sql & vbCrLf & " Order By"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & " partitadoppia.NumeroTransazione,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & " partitadoppia.dataTransazione"
        ' The command runs on the shared connection cs opened by Apri_Cs. Cs_close is called only
        ' after the grid has been bound.
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' The query text is kept in StringaExportDataGrid1, which is overwritten by whichever view
        ' loaded last.
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        ' Load reads the whole result into Elenco before the command is disposed, so the grid
        ' binds to an in-memory table rather than to the reader.
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGridRiassunto.InitializeLifetimeService()
        On Error Resume Next
        Dim bs = New BindingSource(Elenco, Nothing)
        DataGridRiassunto.ReadOnly = False
        DataGridRiassunto.DataSource = bs

        If DataGridRiassunto.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridRiassunto.Columns
                ' Each header cell is wrapped in DataGridViewAutoFilterColumnHeaderCell to give
                ' the column a filter drop-down. This has to happen after binding, because only
                ' then are the columns generated from Elenco.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGridRiassunto.RowTemplate.Height = 19
        Cs_close(cs, Command)

        ' ReadOnly is off while binding and back on afterwards, and the loop below also locks each
        ' column individually.
        DataGridRiassunto.ReadOnly = True

        On Error Resume Next
        For i = 0 To DataGridRiassunto.Columns.Count - 1

            DataGridRiassunto.Columns(i).ReadOnly = True
        Next
        ' Widths go by select position: 0 origin number, 1 origin city, 2 project title, 3
        ' transaction number, 4 city, 5 date, 6 currency.
        DataGridRiassunto.Columns(0).Width = 100
        DataGridRiassunto.Columns(1).Width = 130
        DataGridRiassunto.Columns(2).Width = 350
        DataGridRiassunto.Columns(3).Width = 100
        DataGridRiassunto.Columns(4).Width = 120
        DataGridRiassunto.Columns(5).Width = 100
        DataGridRiassunto.Columns(6).Width = 70
        DataGridRiassunto.Columns(7).HeaderText = "Dare in Valuta"
        DataGridRiassunto.Columns(8).HeaderText = "Avere in Valuta"
        DataGridRiassunto.Columns(9).HeaderText = "Dare in €"
        DataGridRiassunto.Columns(10).HeaderText = "Avere in €"
        ' Columns from 11 onward (ids and the two original amounts) stay in Elenco but are not
        ' shown.
        For i = 11 To DataGridRiassunto.Columns.Count - 1
            DataGridRiassunto.Columns(i).Visible = False
        Next

        ' The four sums get thousands separators, two decimals and right alignment.
        For i = 7 To 10
            DataGridRiassunto.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridRiassunto.Columns(i).Width = 100
            DataGridRiassunto.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        TraduciFormDataGrid_movimenti_Ripartizione1()
        Calcola_totaliRiassunto()
        On Error Resume Next
        ' Binding selects the first row, so that selection is cleared first. When PosDgv1 is set,
        ' the grid scrolls to PosStart1 and selects row PosDgv1, and an index past the new row
        ' count fails silently under On Error Resume Next.
        DataGridRiassunto.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGridRiassunto.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridRiassunto.Rows(DataGridRiassunto.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridRiassunto.Rows(0).Selected = False
            DataGridRiassunto.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Switches the form to the check view: one row per origin transaction and office, with the
    ''' sums of its allocations (columns 4 to 7) beside the original amount (8 and 9), under the
    ''' same filters as the other two views.
    ''' </summary>
    Private Sub RidimensionaControllo()
        ' As in the summary view, errors are skipped line by line, so a missing column or an empty
        ' result leaves the grid partly formatted instead of raising.
        On Error Resume Next
        DataGridContollo.Visible = True
        Command1.Visible = True
        DataGridDett.Visible = False
        Button2.Visible = False
        DataGridRiassunto.Visible = False
        Button3.Visible = False

        ' Grouping by origin transaction, origin city and currency folds every allocation of one
        ' origin into a single row that shows the earliest allocation date. An origin whose
        ' allocations use two currencies appears twice.
        sql = "SELECT"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " elencosedi_1.Città AS SedeOrigine,"
        sql = sql & vbCrLf & " MIN(partitadoppia.DataTransazione) AS DataTransazione,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi) AS Dare,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoPrelievi) AS Avere,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi) AS DareEuro,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroPrelievi) AS AvereEuro,"
        ' The same two subqueries as in the summary give the origin's own balance. Columns 4 to 7
        ' can then be compared with 8 and 9: an original of 800 against allocations whose Dare
        ' minus Avere is 600 leaves a difference of 200.
        sql = sql & vbCrLf & "     (SELECT     SUM(Importodepositi - importoprelievi) AS Saldo"
        sql = sql & vbCrLf & "       FROM          partitadoppia P INNER JOIN"
        sql = sql & vbCrLf & "        conti C ON C.idconto = p.idconto"
        sql = sql & vbCrLf & "       WHERE      P.numerotransazione = PartitaDoppiaRipartizioni.numerotransazioneorigine AND p.idsede = PartitaDoppiaRipartizioni.idsedeorigine and "
        sql = sql & vbCrLf & "        (c.idmastro = 1 OR"
        sql = sql & vbCrLf & "        c.idmastro = 4)) AS ImportoOriginale,"
        sql = sql & vbCrLf & "     (SELECT     SUM(eurodepositi - europrelievi) AS Saldo"
        sql = sql & vbCrLf & "       FROM          partitadoppia P INNER JOIN"
        sql = sql & vbCrLf & "        conti C ON C.idconto = p.idconto"
        sql = sql & vbCrLf & "       WHERE      P.numerotransazione = PartitaDoppiaRipartizioni.numerotransazioneorigine AND p.idsede = PartitaDoppiaRipartizioni.idsedeorigine and "
        sql = sql & vbCrLf & "        (c.idmastro = 1 OR"
        sql = sql & vbCrLf & "        c.idmastro = 4)) AS EuroOriginale,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione and "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
        ' There is no join on progetti or on the allocation office here, so no row is dropped for
        ' a missing project. The project filter still applies through partitadoppia's own
        ' idprogettorendiconto.
        sql = sql & vbCrLf & " INNER JOIN conti ON conti.Idconto = partitadoppia.Idconto"
        sql = sql & vbCrLf & " INNER JOIN elencosedi elencosedi_1 ON PartitaDoppiaRipartizioni.IdSedeOrigine = elencosedi_1.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute ON partitadoppia.IdValuta = valute.Id"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "    (conti.idmastro = 1 OR  conti.idmastro = 4)"
        If Not IsNt(Numerotransazione.Text) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.NumeroTransazioneOrigine=" & Val(Numerotransazione.Text)
        End If
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.idsedeorigine=" & C_Sede
        End If
        ' Here each date bound applies independently and both are inclusive comparisons through
        ' StringaData, unlike the summary's range and open-bound logic. N_transizione and
        ' Sede_Passaggio are not applied in this view.
        If Not IsNt(DataInizio.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione >= " & StringaData(CDate(DataInizio.Text))
        End If
        If Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione <= " & StringaData(CDate(DataFine.Text))
        End If
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and  partitadoppia.idValuta = " & C_Valuta
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  partitadoppia.idprogettorendiconto = " & C_Progetto
        End If
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " elencosedi_1.Città,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine"
        sql = sql & vbCrLf & " Order By"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine"
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGridContollo.ReadOnly = False
        ' The generated columns follow the select order: 0 origin number, 1 origin city, 2 date, 3
        ' currency, 4 to 7 sums, 8 and 9 originals, and 10 IdSedeOrigine, which is hidden below.
        DataGridContollo.DataSource = New BindingSource(Elenco, Nothing)
        For Each column As DataGridViewColumn In DataGridContollo.Columns
            column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
            column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
        Next
        DataGridContollo.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGridContollo.ReadOnly = True
        DataGridContollo.Columns(4).HeaderText = "Dare in Valuta"
        DataGridContollo.Columns(5).HeaderText = "Avere in Valuta"
        DataGridContollo.Columns(6).HeaderText = "Dare in €"
        DataGridContollo.Columns(7).HeaderText = "Avere in €"
        DataGridContollo.Columns(8).HeaderText = "Originale"
        DataGridContollo.Columns(9).HeaderText = "Originale €"
        DataGridContollo.Columns(10).Visible = False
        For i = 4 To 9
            DataGridContollo.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridContollo.Columns(i).Width = 100
            DataGridContollo.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        TraduciFormDataGrid_movimenti_Ripartizione2()
        Calcola_totaliControllo()
        ' This restores the scroll offset PosStart1 and the selected row PosDgv1 as in the
        ' summary, deselecting the row that binding selected first. A PosDgv1 past the last row
        ' fails silently under On Error Resume Next.
        If Not IsNt(PosDgv1) Then
            DataGridContollo.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridContollo.Rows(0).Selected = False
            DataGridContollo.Rows(PosDgv1).Selected = True
        End If
    End Sub

End Class
