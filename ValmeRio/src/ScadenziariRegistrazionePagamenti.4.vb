' Loads and lays out the supplier payment-schedule grids from SQL Server. Ridimensiona lists open
' payment instalments in DataGrid1 and then calls InizializzaDataGrid, which makes the Sel and
' Importo columns editable. RidimensionaDG2 totals the instalments flagged Seleziona=1 per
' supplier in DataGrid2. Ripristina writes the selected total into TotalePagamento and rebuilds
' the selected-rows query. The methods share the sql field, the connections cn and cs (opened by
' Apri_Cs and closed by Cs_close), and Check1, whose state adds or removes the project and city
' columns and so shifts every column index used afterwards.
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the DataGrid1 query from the filter controls, loads it into Elenco, then sets
    ''' headers, widths, formats and editability by column position, and finally restores the
    ''' previous scroll position and selection.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Errors are skipped for the whole method, so a failing CREATE VIEW or a column index past
        ' the end does not stop the grid from loading.
        On Error Resume Next

        ' Each call tries to create the view again; SQL Server rejects CREATE VIEW for an existing
        ' name, and the error is passed over.
        sql = " CREATE VIEW DebitiScadenziario AS ("
        sql = sql & vbCrLf & " SELECT IDContatto, SUM(ImportoDepositi - ImportoPrelievi) AS Saldo"
        sql = sql & vbCrLf & " FROM   partitadoppia AS P"
        sql = sql & vbCrLf & " GROUP BY IDContatto"
        ' Only real contacts (ID above zero) whose deposits minus withdrawals come out negative
        ' are kept. For example, deposits of 100 and withdrawals of 250 give -150 and the contact
        ' stays.
        sql = sql & vbCrLf & " HAVING        (IDContatto > 0) AND (SUM(ImportoDepositi - ImportoPrelievi) < 0)"
        sql = sql & vbCrLf & "   )"
        cn.Execute(sql)

        ' Column positions 0 to 9 (name, Seleziona, issue date, invoice number, description, due
        ' date, currency, amount, amount in currency, SaldoC) are fixed; the header, width and
        ' format code below indexes them by number.
        sql = "SELECT     TOP (100) PERCENT"
        sql = sql & vbCrLf & " contatti.NomeSocietà"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.Seleziona"
        sql = sql & vbCrLf & " ,FornitoriDebiti.DataEmissione"
        sql = sql & vbCrLf & " ,FornitoriDebiti.NumeroFattura"
        sql = sql & vbCrLf & " ,FornitoriDebiti.Descrizione"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.DataPagamento"
        sql = sql & vbCrLf & " ,V.Descrizione"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.ImportoPagamento"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.ImportoPagamentoVal"
        sql = sql & vbCrLf & " ,DS.Saldo As SaldoC"
        ' With Check1 unchecked, project and city take positions 10 and 11 and push the ID columns
        ' to 12–16; with it checked, the ID columns sit at 10–14.
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " ,progetti.TitoloBreve"
            sql = sql & vbCrLf & " ,E.Città"
        End If

        sql = sql & vbCrLf & " ,FornitoriPagamenti.ID  "
        sql = sql & vbCrLf & " ,FornitoriPagamenti.IdDebito"
        sql = sql & vbCrLf & " ,partitadoppia.idprogettoRendiconto"
        sql = sql & vbCrLf & " ,partitadoppia.idsedecompetenza"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.idFornitore"


        sql = sql & vbCrLf & " From FornitoriDebiti"
        sql = sql & vbCrLf & " Inner Join FornitoriPagamenti ON FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"
        sql = sql & vbCrLf & " Inner Join contatti ON FornitoriPagamenti.IdFornitore = contatti.IdContatto"
        sql = sql & vbCrLf & " Inner Join partitadoppia ON FornitoriPagamenti.idTransazione = partitadoppia.IDTransazione"
        sql = sql & vbCrLf & " Inner Join Valute V ON V.ID= FornitoriPagamenti.IDValuta"
        ' Because this is an inner join, suppliers missing from the view (zero or positive
        ' balance) never appear, not even rows with Seleziona=1.
        sql = sql & vbCrLf & " INNER JOIN DebitiScadenziario DS ON DS.idcontatto =FornitoriPagamenti.idFornitore  "

        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " Inner Join progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & " Inner Join elencosedi E ON partitadoppia.idsedecompetenza = E.IDsede"
        End If
        sql = sql & vbCrLf & " WHERE "

        ' Each checked Excl box adds a negated type test, and the tests are joined by AND inside
        ' one bracket. Excl1 plus Excl3 gives "(Not IdTipoAnagrafica=7 AND Not IdTipoAnagrafica=2)
        ' AND".
        Dim almenoUno As Boolean
        almenoUno = False
        If Excl1.Checked Then
            If almenoUno Then
                sql = sql & vbCrLf & " AND"
            Else
                sql = sql & vbCrLf & "("
            End If
            sql = sql & vbCrLf & "Not IdTipoAnagrafica=7"
            almenoUno = True
        End If
        If Excl2.Checked Then
            If almenoUno Then
                sql = sql & vbCrLf & " AND"
            Else
                sql = sql & vbCrLf & "("
            End If
            sql = sql & vbCrLf & " Not IdTipoAnagrafica=19"
            almenoUno = True
        End If
        If Excl3.Checked Then
            If almenoUno Then
                sql = sql & vbCrLf & " AND"
            Else
                sql = sql & vbCrLf & "("
            End If
            sql = sql & vbCrLf & "  Not IdTipoAnagrafica=2"
            almenoUno = True
        End If
        If Excl4.Checked Then
            If almenoUno Then
                sql = sql & vbCrLf & " AND"
            Else
                sql = sql & vbCrLf & "("
            End If
            sql = sql & vbCrLf & "  Not IdTipoAnagrafica=4"
            almenoUno = True
        End If
        If Excl5.Checked Then
            If almenoUno Then
                sql = sql & vbCrLf & " AND"
            Else
                sql = sql & vbCrLf & "("
            End If
            sql = sql & vbCrLf & "  Not IdTipoAnagrafica=5"
            almenoUno = True
        End If

        ' The bracket is closed and linked to the open-amount clause only when at least one
        ' exclusion was written; otherwise WHERE is followed directly by that clause.
        If almenoUno Then
            sql = sql & vbCrLf & ") AND"
        End If

        ' Keeps instalments whose ImportoPagamento is larger than ImportoPagato. Counting brackets
        ' across these two lines leaves one outer bracket open, so the date, name and Solo filters
        ' fall inside it until it is closed further down.
        sql = sql & vbCrLf & " ( (( NOT (FornitoriPagamenti.ImportoPagamento <= FornitoriPagamenti.ImportoPagato)) "
        sql = sql & vbCrLf & "  OR ( (FornitoriPagamenti.ImportoPagamento > FornitoriPagamenti.ImportoPagato))) "

        ' The typed date goes through CDate and MinoreStringaData to build the comparison value,
        ' so only instalments due before that date remain.
        If Not IsNothing.IsNt(DataScadenza.Text) Then sql = sql & vbCrLf & " And FornitoriPagamenti.DataPagamento < " & MinoreStringaData(CDate(DataScadenza.Text))
        ' Doubling each apostrophe keeps one typed in the search text inside the SQL literal. The
        ' match is a substring match anywhere in the company name.
        If Not IsNothing.IsNt(Nome.Text) Then sql = sql & vbCrLf & " And contatti.nomesocietà Like '%" & Replace(Nome.Text, "'", "''") & "%'"

        ' Solo boxes add type tests joined by OR in one bracket that starts with AND. The first
        ' checked box opens "AND (" and jumps past the " OR ". Solo1 plus Solo3 gives " AND
        ' (IdTipoAnagrafica=7 OR IdTipoAnagrafica=2 ) ".
        Dim AlmenoUnoSolo As Boolean
        AlmenoUnoSolo = False

        If Solo1.Checked Then
            sql = sql & vbCrLf & " AND (IdTipoAnagrafica=7"
            AlmenoUnoSolo = True
        End If
        If Solo2.Checked Then
            If AlmenoUnoSolo Then
            Else
                sql = sql & vbCrLf & "AND ("
                GoTo 10
            End If
            sql = sql & vbCrLf & " OR "
10:
            sql = sql & "IdTipoAnagrafica=19"
            AlmenoUnoSolo = True
        End If
        If Solo3.Checked Then
            If AlmenoUnoSolo Then
            Else
                sql = sql & vbCrLf & "AND ("
                GoTo 20
            End If
            sql = sql & vbCrLf & " OR "
20:

            sql = sql & "IdTipoAnagrafica=2"
            AlmenoUnoSolo = True
        End If
        If Solo4.Checked Then
            If AlmenoUnoSolo Then
            Else
                sql = sql & vbCrLf & "AND ("
                GoTo 30
            End If
            sql = sql & vbCrLf & " OR "
30:
            sql = sql & "IdTipoAnagrafica=4"
            AlmenoUnoSolo = True
        End If
        If Solo5.Checked Then
            If AlmenoUnoSolo Then
            Else
                sql = sql & vbCrLf & "AND ("
                GoTo 40
            End If
            sql = sql & vbCrLf & " OR "
40:
            ' Solo5 covers four type codes at once, so it contributes several OR terms to the same
            ' bracket.
            sql = sql & "IdTipoAnagrafica=1 OR IdTipoAnagrafica=3 OR IdTipoAnagrafica=5 OR IdTipoAnagrafica=10"
            AlmenoUnoSolo = True
        End If
        If Solo6.Checked Then
            If AlmenoUnoSolo Then
            Else
                sql = sql & vbCrLf & "AND ("
                GoTo 50
            End If
            sql = sql & vbCrLf & " OR "
50:
            sql = sql & "IdTipoAnagrafica=5 "
            AlmenoUnoSolo = True
        End If
        ' The Solo bracket is closed only when a Solo box added one; otherwise control jumps
        ' straight to closing the outer bracket.
        If Not AlmenoUnoSolo Then GoTo 60
        If AlmenoUnoSolo = True Then GoTo 55
        GoTo 60
55:
        sql = sql & " ) "
60:
        ' Closes the outer bracket opened with the open-amount clause.
        sql = sql & vbCrLf & "  )"

        ' AND binds tighter than OR, so any row already flagged Seleziona=1 is returned even if it
        ' is fully paid or filtered out. This keeps ticked rows visible while the filters change.
        sql = sql & vbCrLf & " or FornitoriPagamenti.Seleziona=1"
        sql = sql & vbCrLf & " Order By"
        sql = sql & vbCrLf & " contatti.NomeSocietà"
        sql = sql & vbCrLf & " ,FornitoriDebiti.DataEmissione"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.DataPagamento"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.IdDebito"
        sql = sql & vbCrLf & " ,FornitoriPagamenti.ID  "

        ' The query runs on cs into a new Elenco table, and the SQL text is kept in
        ' StringaExportDataGrid1.
        Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)

        Command01.Dispose()
        Me.DataGrid1.InitializeLifetimeService()

        Dim bs = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Every header is wrapped in an auto-filter header cell, so users can filter each
                ' column from its header through the BindingSource.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        ' The loop runs from the last index to itself, so it hides only the final column.
        For i = DataGrid1.Columns.Count - 1 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i

        On Error Resume Next
        ' Every column is made read-only first; InizializzaDataGrid later reopens only Sel and
        ' Importo.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(0).HeaderText = "Fornitore"
        DataGrid1.Columns(1).HeaderText = "Sel"
        DataGrid1.Columns(2).HeaderText = "Data Emissione"
        DataGrid1.Columns(3).HeaderText = "Num.Fatt."
        DataGrid1.Columns(4).HeaderText = "Descrizione"
        DataGrid1.Columns(5).HeaderText = "Data Scad"
        DataGrid1.Columns(6).HeaderText = "Val"
        DataGrid1.Columns(7).HeaderText = "Importo"
        DataGrid1.Columns(8).HeaderText = "Imp. Val."
        DataGrid1.Columns(9).HeaderText = "Saldo Contabile"
        DataGrid1.Columns(0).Width = 280
        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).Width = 280
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 40
        DataGrid1.Columns(10).Width = 70
        ' Hides every column after SaldoC. With Check1 checked there are columns 0–14, with it
        ' unchecked 0–16; indices past the last one raise errors that are skipped.
        DataGrid1.Columns(10).Visible = False
        DataGrid1.Columns(11).Visible = False
        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).Visible = False
        DataGrid1.Columns(14).Visible = False
        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).Visible = False
        DataGrid1.Columns(17).Visible = False
        DataGrid1.Columns(18).Visible = False
        DataGrid1.Columns(19).Visible = False

        ' When Check1 is unchecked, project and city were hidden by the index loop above, so they
        ' are shown again by name, which stays correct whatever their position.
        If Not Check1.CheckState = CheckState.Checked Then

            sql = sql & vbCrLf & " ,progetti.TitoloBreve"
            sql = sql & vbCrLf & " ,E.Città"

            DataGrid1.Columns("TitoloBreve").Visible = True
            DataGrid1.Columns("TitoloBreve").Width = 140
            DataGrid1.Columns("TitoloBreve").HeaderText = "Progetto competenza"

            DataGrid1.Columns("Città").Visible = True
            DataGrid1.Columns("Città").Width = 100

        End If
        ' Amount, amount in currency and balance are right-aligned with grouped thousands and two
        ' decimals, so 1234.5 is shown with a group separator and two decimal places.
        For i = 7 To 9
            DataGrid1.Columns(i).Width = 85
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' Must run after the layout above because it relies on Sel being at column 1 and Importo
        ' at column 7.
        InizializzaDataGrid()
        ' Restores the earlier view. The grid scrolls to PosStart1, the rows selected by default
        ' after binding are cleared, and row PosDgv1 is reselected; an out-of-range position is
        ' skipped by the error handling.
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If


    End Sub

    ''' <summary>
    ''' Sums ImportoPagamento and ImportoPagamentoVal over the rows flagged Seleziona=1, one row per
    ''' supplier, or per supplier, project and city when Check1 is unchecked.
    ''' </summary>
    Private Sub RidimensionaDG2()
        sql = "SELECT     TOP (100) PERCENT"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        ' The optional project and city columns come before the sums, so the amount columns are at
        ' 1–2 or 3–4 depending on Check1.
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " progetti.TitoloBreve as progetto,"
            sql = sql & vbCrLf & " E.città, "
        End If
        sql = sql & vbCrLf & " sum(FornitoriPagamenti.ImportoPagamento) as Pagamento,"
        sql = sql & vbCrLf & " sum(FornitoriPagamenti.ImportoPagamentoVal) as PagamentoVal"
        sql = sql & vbCrLf & " From FornitoriPagamenti "
        sql = sql & vbCrLf & " Inner Join"
        sql = sql & vbCrLf & " contatti ON FornitoriPagamenti.IdFornitore = contatti.IdContatto"
        ' These joins exist only when Check1 is unchecked; payments without a matching
        ' transaction, project or site row then drop out of the totals.
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " Inner Join"
            sql = sql & vbCrLf & " partitadoppia ON FornitoriPagamenti.idTransazione = partitadoppia.IDTransazione"
            sql = sql & vbCrLf & " Inner Join"
            sql = sql & vbCrLf & " progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & " Inner Join"
            sql = sql & vbCrLf & " elencosedi E ON partitadoppia.idsedecompetenza = E.IDsede"
        End If
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " FornitoriPagamenti.seleziona = 1"
        sql = sql & vbCrLf & " group By"
        sql = sql & vbCrLf & " contatti.NomeSocietà"
        ' The grouping and ordering must list the same non-aggregated columns as the SELECT, so
        ' each Check1 branch adds project and city in all three places.
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & ", Titolobreve"
            sql = sql & vbCrLf & ", E.città"

        End If

        sql = sql & vbCrLf & " Order By"
        sql = sql & vbCrLf & " contatti.NomeSocietà"
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & ", Titolobreve"
            sql = sql & vbCrLf & ", E.città"

        End If

        ' Same loading path as DataGrid1: run on cs, keep the text in StringaExportDataGrid2, bind
        ' through a BindingSource and add auto-filter headers.
        Apri_Cs()
        Pagamenti = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText

        Pagamenti.Clear()
        Pagamenti.Load(Command02.ExecuteReader)

        Command02.Dispose()
        Me.DataGrid2.InitializeLifetimeService()

        Dim bs = New BindingSource(Pagamenti, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs

        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True

        ' Errors raised before this point in the method are not skipped and stop it.
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i


        DataGrid2.Columns(0).Width = 250
        ' The formatting follows the column shift from Check1: in the checked layout the sums are
        ' columns 1–2, in the unchecked layout columns 3–4.
        If Check1.CheckState = CheckState.Checked Then
            DataGrid2.Columns(1).Width = 120
            DataGrid2.Columns(1).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(2).Width = 120
            DataGrid2.Columns(2).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            DataGrid2.Columns(1).Width = 250
            DataGrid2.Columns(2).Width = 120
            DataGrid2.Columns(3).Width = 100
            DataGrid2.Columns(3).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(4).Width = 100
            DataGrid2.Columns(4).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End If
        On Error Resume Next
        ' Clears the row-0 selection that binding leaves in both grids before DataGrid2's previous
        ' position is restored.
        DataGrid1.Rows(0).Selected = False
        DataGrid2.Rows(0).Selected = False

        If Not IsNothing.IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Colours DataGrid1 and sets editability by position: only Sel (1) and Importo (7) are white
    ''' and editable, and every other column is yellow and read-only.
    ''' </summary>
    Private Sub InizializzaDataGrid()

        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 7 To 7
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

        End With

        ' The grid-level flag set by Ridimensiona is lifted so that the per-column flags below
        ' decide which cells can be edited.
        DataGrid1.ReadOnly = False

        With DataGrid1
            For i = 0 To 0
                .Columns(i).ReadOnly = True
            Next

            For i = 1 To 1
                .Columns(i).ReadOnly = False
            Next

            For i = 2 To 3
                .Columns(i).ReadOnly = True
            Next

            For i = 4 To 4
                .Columns(i).ReadOnly = True
            Next

            For i = 5 To 6
                .Columns(i).ReadOnly = True
            Next

            For i = 7 To 7
                .Columns(i).ReadOnly = False
            Next

            ' Runs to ColumnCount - 1, so it covers the extra columns in either Check1 layout.
            For i = 8 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With

    End Sub

    ''' <summary>
    ''' Shows the total of the selected instalments, then rebuilds the selected-rows query in sql.
    ''' </summary>
    Private Sub Ripristina()
        With rrcd1
            ' "not seleziona = 0" counts every non-zero flag, while the other queries test
            ' Seleziona=1; rows with a NULL flag count in neither.
            .Open(" SELECT sum(Importopagamento) as Totale FROM fornitoripagamenti   where not seleziona =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            If Not .EOF Then
                ' When no row is selected, SUM returns NULL and TotalePagamento shows zero.
                If Not IsNothing.IsNt(.Fields("Totale").Value) Then
                    TotalePagamento.Text = FormatNumber(.Fields("Totale").Value, 2)
                Else
                    TotalePagamento.Text = FormatNumber(0, 2)
                End If
                ' An aggregate without GROUP BY returns one row, so the recordset is closed here.
                .Close()
            End If
        End With
        ' Errors are skipped only from here on; a failure in the total query above still stops the
        ' method.
        On Error Resume Next

        sql = "SELECT     TOP (100) PERCENT"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & vbCrLf & " FornitoriPagamenti.Seleziona,"
        sql = sql & vbCrLf & " FornitoriDebiti.DataEmissione,"
        sql = sql & vbCrLf & " FornitoriDebiti.NumeroFattura,"
        sql = sql & vbCrLf & " FornitoriDebiti.Descrizione,"
        sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento,"
        sql = sql & vbCrLf & " FornitoriPagamenti.ImportoPagamento,"
        ' DataPagato is the latest payment date among all rate rows of the same debt, not only of
        ' this instalment.
        sql = sql & vbCrLf & " (select max(datapagato) as Data from FornitoriRatePagamenti where FornitoriPagamenti.IDdebito = FornitoriRatePagamenti.Iddebito) as DataPagato,"
        ' ImportoPagato adds up the rate rows linked to this instalment's ID, so each instalment
        ' shows its own paid amount.
        sql = sql & vbCrLf & " (select sum(ImportoPagato) as ImportoPagato from FornitoriRatePagamenti where FornitoriPagamenti.ID = FornitoriRatePagamenti.IdRata) as ImportoPagato,"
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " progetti.TitoloBreve,"
            sql = sql & vbCrLf & " E.Città,"
        End If
        sql = sql & vbCrLf & " FornitoriPagamenti.ID , "
        sql = sql & vbCrLf & " FornitoriPagamenti.IdDebito,"
        sql = sql & vbCrLf & " partitadoppia.idprogettoRendiconto,"
        sql = sql & vbCrLf & " partitadoppia.idsedecompetenza,"
        sql = sql & vbCrLf & " FornitoriPagamenti.idFornitore"
        sql = sql & vbCrLf & " From FornitoriDebiti"
        sql = sql & vbCrLf & " Inner Join"
        sql = sql & vbCrLf & " FornitoriPagamenti ON FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"
        sql = sql & vbCrLf & " Inner Join"
        sql = sql & vbCrLf & " contatti ON FornitoriPagamenti.IdFornitore = contatti.IdContatto"
        sql = sql & vbCrLf & " Inner Join"
        sql = sql & vbCrLf & " partitadoppia ON FornitoriPagamenti.idTransazione = partitadoppia.IDTransazione"
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " Inner Join"
            sql = sql & vbCrLf & " progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & " Inner Join"
            sql = sql & vbCrLf & " elencosedi E ON partitadoppia.idsedecompetenza = E.IDsede"
        End If
        ' Only rows flagged Seleziona=1 are kept, with no type, date or name filters.
        sql = sql & vbCrLf & " where FornitoriPagamenti.seleziona =1"
        sql = sql & vbCrLf & " Order By"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento"
        If Check1.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & " , titolobreve"
            sql = sql & vbCrLf & " , E.città"
        End If

        Apri_Cs()

    End Sub

End Class
