' Builds and runs the query behind the transaction grid of the filter form, then binds and lays
' out the result. Ridimensiona assembles the SQL piece by piece from the state of several check
' boxes, the C_ filter fields and the helpers F_Riporti, F_Filtra and F_FiltraDate. It loads the
' rows into a DataTable and binds them to DataGrid1. It then sets headers, widths and number
' formats by column position, so the SELECT list order and the layout code must change together.
' Last, it restores the scroll position kept in PosStart1 and PosDgv1 and calls Calcola_totali.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Math
Partial Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    Private PosDgv1% '  trova la posizione della riga attiva (se devo mantenere il puntatore sulla stessa figura)
    Private PosStart1% '  trova la prima posizione vicibile  (se devo mantenere il puntatore sulla stessa figura)
    ''' <summary>
    ''' Holds the exact SQL text last loaded into DataGrid1, so the rows can be reproduced from the
    ''' same query.
    ''' </summary>
    Private StringaExportDataGrid1$
    ''' <summary>
    ''' Filter values read when the query is built: C_Conto, then C_gruppoMastro, decide whether
    ''' F_Riporti text is put ahead of the SELECT, and C_Badge adds a hidden extra badge column.
    ''' </summary>
    Private C_Badge$
    Private C_gruppoMastro#
    Private C_Conto#

    ''' <summary>
    ''' Rebuilds DataGrid1 from scratch on every call: it composes the query, loads it, relabels and
    ''' formats the columns by index, restores the scroll position and recomputes the totals.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Errors while the SQL string is being composed are skipped; the handler switches to L1
        ' only around the database call.
        On Error Resume Next

        ' Only DataGrid1 is shown by this layout; the other two grids are hidden.
        DataGrid1.Visible = True
        DataGrid2.Visible = False
        DataGrid3.Visible = False


        Elenco = New DataTable
        sql = ""
        ' The F_Riporti prefix is chosen in order. If C_Conto is set, it is added only when
        ' F_Economico returns 0 for that account. Otherwise, if a group is set, the account value
        ' CaricaValore returns for it is tested the same way. With neither filter set, the prefix
        ' is always added.
        If Not IsNt(C_Conto) Then
            If Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) = 0 Then
                sql = F_Riporti() & vbCrLf
            End If
        ElseIf Not IsNt(C_gruppoMastro) Then
            Dim ierg As Double = CaricaValore("Conti", "idconto", "idgruppocoge", C_gruppoMastro)
            If Funzioni_leggi_conto_fornitori.F_Economico(ierg) = 0 Then
                sql = F_Riporti() & vbCrLf
            End If
        Else
            sql = F_Riporti() & vbCrLf
        End If
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " P.IDTransazione,"
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.Datareport,"
        sql = sql & vbCrLf & " P.NumeroTransazione, "
        sql = sql & vbCrLf & " E.Città, "
        ' Rows whose stored flag is 1 or -1 both count as ticked; the BIT cast makes the column
        ' load as Boolean, so the grid shows it as a check box.
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "

        ' Check15 switches between the account table and the group table, which are both joined
        ' under alias C. This changes what columns 6 and 7 hold but not their positions.
        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " C.contoreport, "
            ' A movement linked to a contact (idcontatto > 0) shows the contact's company name
            ' instead of the account or group text.
            sql = sql & vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, "
        Else
            sql = sql & vbCrLf & " C.BudgetItem, "
            sql = sql & vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else C.Dettagli end as nomeconto, "
        End If

        ' With CheckBox1 ticked, column 8 shows the company name of the contact whose badge
        ' matches; this relies on the C1 join added further down.
        If CheckBox1.CheckState <> CheckState.Checked Then
            sql = sql & vbCrLf & " P.badge  As Badge,  "
        Else
            sql = sql & vbCrLf & " C1.Nomesocietà As Badge,  "
        End If

        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.Ref_Nr, "
        sql = sql & vbCrLf & " V.Descrizione As Curr , "
        sql = sql & vbCrLf & " P.ImportoDepositi , "
        sql = sql & vbCrLf & " P.ImportoPrelievi, "
        sql = sql & vbCrLf & " P.EuroDepositi, "
        sql = sql & vbCrLf & " P.EuroPrelievi, "
        ' Exchange rate from the two amount pairs, forced to 1 when the euro total is zero to
        ' avoid a division by zero. Example: deposits 150 in currency and 100 in euro give 150/100
        ' = 1.5, shown as 1.5000.
        sql = sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto, "
        ' Project title found through any line sharing this transaction number and branch;
        ' grouping folds repeated lines that point to the same project into one value.
        sql = sql & vbCrLf & " (SELECT PR.TitoloBreve"
        sql = sql & vbCrLf & "          FROM   partitadoppia AS B INNER JOIN"
        sql = sql & vbCrLf & "                         progetti AS PR ON PR.ID = B.idprogettorendiconto"
        sql = sql & vbCrLf & "          WHERE (B.NumeroTransazione = P.NumeroTransazione) AND (B.IdSede = P.IdSede)"
        sql = sql & vbCrLf & "          GROUP BY PR.TitoloBreve) AS [Prog Origine],"

        ' Without CheckBox2, placeholder constants keep these four columns at positions 19 to 22,
        ' so the index-based formatting below still lines up; they are hidden later.
        If CheckBox2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " P.IsoValuta, "
            sql = sql & vbCrLf & " P.DareRendiconto, "
            sql = sql & vbCrLf & " P.AvereRendiconto, "
            sql = sql & vbCrLf & " P.TassoCambio, "
        Else
            sql = sql & vbCrLf & " '' as IsoValuta, "
            sql = sql & vbCrLf & " 0 as DareRendiconto, "
            sql = sql & vbCrLf & " 0 as AvereRendiconto, "
            sql = sql & vbCrLf & " 0 as TassoCambio, "
        End If

        sql = sql & vbCrLf & " EE.Città As Comp, "
        sql = sql & vbCrLf & " EEE.Città As Amm, "
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Definito=1 or P.Definito=-1 THEN 1 ELSE 0 END AS BIT) as Definito, "
        sql = sql & vbCrLf & " P.DataFattura, "
        sql = sql & vbCrLf & " P.tipoiva, "
        sql = sql & vbCrLf & " P.seziva, "
        sql = sql & vbCrLf & " P.NumeroFatturaAcquisto, "
        ' An extra badge column is added when a badge filter is set and names are not shown. It
        ' lands at index 30, past the visible layout, and shifts the Id columns that follow by
        ' one.
        If CheckBox1.CheckState <> CheckState.Checked And Not IsNt(C_Badge) Then
            sql = sql & vbCrLf & " P.badge,  "
        End If

        sql = sql & vbCrLf & " P.IdProgettorendiconto, "
        sql = sql & vbCrLf & " P.IdSede, "
        sql = sql & vbCrLf & " P.IdSedeCompetenza, "
        sql = sql & vbCrLf & " P.IdSedeAmm, "
        sql = sql & vbCrLf & " P.IdGruppo, "
        sql = sql & vbCrLf & " P.IdConto, "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " P.IdContatto "
        sql = sql & vbCrLf & " FROM "
        ' The source table name comes from NomeContabilità and is placed directly into the query
        ' text.
        sql = sql & vbCrLf & " " & NomeContabilità & "  AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "

        If Check15.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            sql = sql & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If

        sql = sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        If CheckBox1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " LEFT JOIN contatti C1 ON P.badge = C1.badge "
        End If
        ' Filtering text from F_Filtra and F_FiltraDate goes between the last join and ORDER BY.
        sql = sql & F_Filtra()
        sql = sql & F_FiltraDate()
        sql = sql & vbCrLf & " ORDER BY "

        ' Check2 sorts by transaction date first; otherwise report date comes first. Transaction
        ' number always breaks ties.
        If Check2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " DataTransazione, "
            sql = sql & vbCrLf & " Datareport,"
        Else
            sql = sql & vbCrLf & " Datareport,"
            sql = sql & vbCrLf & " DataTransazione, "
        End If

        sql = sql & vbCrLf & " NumeroTransazione"

        ' From here on, a failure jumps to L1, which reports the error and saves the query text.
        On Error GoTo L1
        ' The query text is saved before it runs, so the command that was tried can be inspected
        ' even if it fails.
        SalvaInTxtComando(sql)

        Apri_Cs()

        Dim rDG1 As New SqlCommand
        Dim rs As New DataTable
        rDG1 = cs.CreateCommand
        rDG1.CommandText = sql
        StringaExportDataGrid1 = rDG1.CommandText

        rs.Clear()
        ' All rows are read into the in-memory table before the command is disposed, so the grid
        ' binds to data that no longer depends on the reader.
        rs.Load(rDG1.ExecuteReader)
        rDG1.Dispose()

        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.RowTemplate.ReadOnly = False
        ' Row height and read-only state are set on the template, which is used for the rows
        ' created when the table is bound.
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = True

        ' visualizzo la griglia
        Dim bs = New BindingSource(rs, Nothing)

        DataGrid1.DataSource = bs

        ' The connection and command are passed to Cs_close once the rows are in rs; the bound
        ' grid works from rs alone.
        ModuliUniversali.Cs_close(cs, rDG1)
        ' Header text is set by position and each error is skipped, so a column missing at an
        ' index loses only its own label.
        On Error Resume Next
        Dim val1% = 0
        ' "EN" gets English headers; every other language code falls to the Italian set. Both
        ' lists hold 30 labels for indices 0 to 29.
        Select Case Id_LinguaClient
            Case Is = "EN"
                DataGrid1.Columns(0).HeaderText = "IDTransazione"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Date"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Report Date"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "R.Nr."
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Branch"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Check"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "B.Line"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "SubAccount or Name"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Badge"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Description"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Ref nr"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Curr"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Debit"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Credit"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Debit €"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Credit €"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Rate"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Project"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Origine "
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Iso "
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Debit Report"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Credit Report"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Exch. R."
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Comp"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Field"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Locked"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Doc Date"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "VAT Kind"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Vat Jour."
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Doc. Nr."

            Case Else
                DataGrid1.Columns(0).HeaderText = "IDTransazione"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Data"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Data report"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "R.Nr."
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Sede"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Spunta"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "B.Line"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "SottoConto Oppure Nome"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Badge"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Descrizione"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Ref nr"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Val"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Dare"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Avere"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Dare €"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Avere €"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Tasso"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Progetto"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Origine "
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Iso Valuta"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Dare Rendiconto"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Avere Rendiconto"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Tasso Cambio"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Comp"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Amm"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Bloccato"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Data Fattura"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Tipo Iva"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "Sez Iva"
                val1 = val1 + 1
                DataGrid1.Columns(val1).HeaderText = "N. Fatt."

        End Select

        DataGrid1.ReadOnly = True
        On Error Resume Next
        ' Every column is first made read-only and visible; selected ones are hidden afterwards.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
            DataGrid1.Columns(i).Visible = True
        Next
        ' The transaction key stays in the data for lookups but is not displayed.
        DataGrid1.Columns(0).Visible = False '  IDtransazione

        DataGrid1.Columns(1).Width = 75 '  data
        DataGrid1.Columns(2).Width = 75 ' data report
        DataGrid1.Columns(3).Width = 65 '  n.r.
        DataGrid1.Columns(4).Width = 60 '  sede
        DataGrid1.Columns(5).Width = 50 '  spunta
        DataGrid1.Columns(6).Width = 80 '  bline
        DataGrid1.Columns(7).Width = 210 '  conto
        DataGrid1.Columns(8).Width = 80 '  badge
        ' Company names need more room than raw badge codes.
        If CheckBox1.CheckState = CheckState.Checked Then
            DataGrid1.Columns(8).Width = 130 '  badge
        End If
        DataGrid1.Columns(9).Width = 360 '  descrizione
        DataGrid1.Columns(10).Width = 200 '  Ref nr.
        DataGrid1.Columns(11).Width = 70 '  Valuta
        ' Widths of columns 12 to 16 are set again by the formatting loops below, which take
        ' precedence.
        DataGrid1.Columns(12).Width = 70  'vedi sotto
        DataGrid1.Columns(13).Width = 50  'vedi sotto
        DataGrid1.Columns(14).Width = 75  'vedi sotto
        DataGrid1.Columns(15).Width = 65  'vedi sotto
        DataGrid1.Columns(16).Width = 50  'vedi sotto
        DataGrid1.Columns(17).Width = 150
        DataGrid1.Columns(18).Width = 150
        DataGrid1.Columns(19).Width = 65  'vedi sotto
        DataGrid1.Columns(22).Width = 65  'vedi sotto
        DataGrid1.Columns(23).Width = 100
        DataGrid1.Columns(23).Width = 50
        DataGrid1.Columns(24).Width = 90
        DataGrid1.Columns(25).Width = 50 '  Bloccato
        DataGrid1.Columns(26).Width = 75
        DataGrid1.Columns(27).Width = 65
        DataGrid1.Columns(28).Width = 65
        DataGrid1.Columns(29).Visible = True
        DataGrid1.Columns(30).Visible = False
        DataGrid1.Columns(31).Visible = False
        DataGrid1.Columns(32).Visible = False
        ' Hides everything after the invoice number: the optional extra badge column and all the
        ' Id columns that follow.
        For i = 30 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next
        ' Original-currency amounts use two decimals with thousands separators and are
        ' right-aligned.
        For i = 12 To 13
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 14 To 15
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' The computed rate uses four decimals, so 1.5 shows as 1.5000.
        For i = 16 To 16
            DataGrid1.Columns(i).Width = 60
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next
        ' Report-currency amounts and their exchange rate are formatted the same way as the
        ' amounts above.
        For i = 20 To 21
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 22 To 22
            DataGrid1.Columns(i).Width = 65
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next

        ' When the report columns carry only placeholders, all four are hidden.
        If CheckBox2.CheckState <> CheckState.Checked Then
            For i = 19 To 22
                DataGrid1.Columns(i).Visible = False
            Next
        End If
        Me.Cursor = Cursors.Default


        ' visualizza la giusta figura del puntino in memoria 
        ' se lo ho selezionato altrimenti vai in testa
        On Error Resume Next
        ' Scrolls back to the first row that was visible before the reload and clears the
        ' selection there and at the remembered row. If either index is now out of range, the
        ' error is skipped.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = False

        ' Totals are computed after the grid has been rebound, so they reflect the rows just
        ' loaded.
        Calcola_totali()
        Exit Sub
L1:
        ' Shows the database error, saves the failing query, then resumes after the statement that
        ' failed, so the layout code still runs.
        MsgBox(Err.Description)

        SalvaInTxtComando(sql)

        Resume Next
    End Sub

End Class
