' Fills two grids for one payment list, identified by Id_Distinta. DataGrid3 shows the supplier
' contacts that have payments to issue in that list, filtered by the P_Sepa flag. DataGrid4 shows
' the list's non-SEPA payment rows that are still to be presented. Each loader builds a SQL
' string, runs it on the shared connection cs opened by Apri_Cs, and loads the result into the
' shared Elenco table, which it binds through a new BindingSource before setting filter headers,
' fonts, widths, headers and editability. DataGrid3 also gets a combo column, CStato, that shows
' state names and stores IDStato; FillCella sets its values from the text Stato column, and the
' editing handler hooks the combo's commit event. Both loaders end by restoring the scroll
' position and selected row from PosStart3/PosDgv3 or PosStart4/PosDgv4.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.ComponentModel
Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

#Region "variabili DataGrid3"

#End Region



#Region "DataGrid3 sedi Fornitori"

    ''' <summary>
    ''' From the On Error GoTo L0 below, any error jumps to L0, whose Resume Next continues at the
    ''' following statement, so a failing step such as a missing column name or an empty grid skips
    ''' only that statement and the rest of the setup still runs.
    ''' </summary>
    Private Sub RidimensionaAnagr
        On Error Resume Next
        ' Lists each contact that has at least one FornitoriEmettiPagamenti row in this distinta
        ' with the matching Sepa value; the LEFT JOIN keeps contacts whose idstato has no Stati
        ' row, giving them a null Stato.
        sql = "SELECT "
        sql = sql & vbCrLf & "        C.IdContatto"
        sql = sql & vbCrLf & "       , C.NomeSocietà"
        sql = sql & vbCrLf & "       , C.Indirizzo"
        sql = sql & vbCrLf & "       , C.Città"
        sql = sql & vbCrLf & "       , C.StatoOProvincia"
        sql = sql & vbCrLf & "       , C.CAP"
        sql = sql & vbCrLf & "       , descstato As Stato "
        sql = sql & vbCrLf & "       , C.Codicefiscale"
        sql = sql & vbCrLf & "       , C.PartitaIva"
        sql = sql & vbCrLf & "       , C.Iban"
        sql = sql & vbCrLf & "       , C.Swift"
        sql = sql & vbCrLf & "       , ABI"
        sql = sql & vbCrLf & "       , CAB"
        sql = sql & vbCrLf & "       , C.CCORRENTE"
        sql = sql & vbCrLf & "       , C.cin AS CIN"
        sql = sql & vbCrLf & "       , C.Bic "
        sql = sql & vbCrLf & "       , C.Banca"
        sql = sql & vbCrLf & "       , C.Sportello"
        sql = sql & vbCrLf & "       , C.Intestatario"
        sql = sql & vbCrLf & " from contatti AS C "
        sql = sql & vbCrLf & " left join stati on C.idstato = stati.idstato"
        sql = sql & vbCrLf & " where EXISTS"
        sql = sql & vbCrLf & "                 (SELECT IdFornitore from FornitoriEmettiPagamenti "
        sql = sql & vbCrLf & "                 where idFornitore= C.Idcontatto "
        ' P_Sepa picks the branch: True keeps Sepa = 1 rows, any other value keeps Sepa = 0 rows.
        If P_Sepa = True Then
            sql = sql & vbCrLf & "                  AND  Sepa = 1"
        Else
            sql = sql & vbCrLf & "                  AND  Sepa = 0"
        End If

        ' Id_Distinta is joined in as text, so it must hold a numeric value for the statement to
        ' parse; the closing parenthesis ends the EXISTS subquery.
        sql = sql & vbCrLf & "                 and NumeroDistinta= " & Id_Distinta & ")"
        sql = sql & vbCrLf & " order by nomesocietà"

        On Error Resume Next
        ' Dropped before rebinding; if no such column exists, the error is ignored by Resume Next.
        DataGrid3.Columns.Remove("DescStato")

        On Error GoTo L0
        Apri_Cs()

        If DataGrid3.Columns("DescStato") IsNot Nothing Then

        End If

        ' A new table on each call, so the table bound to DataGrid4 through its own BindingSource
        ' is left intact when Elenco is reassigned.
        Elenco = New DataTable
        Command03 = cs.CreateCommand

        Command03.CommandText = sql
        ' The exact statement text is kept in StringaExportDataGrid3.
        StringaExportDataGrid3 = Command03.CommandText

        Elenco.Clear()
        Elenco.Load(Command03.ExecuteReader)
        Command03.Dispose()

        DataGrid3.InitializeLifetimeService()

        Dim P1 As New BindingSource(Elenco, Nothing)

        DataGrid3.ReadOnly = False

        DataGrid3.DataSource = P1
        Dim column As DataGridViewColumn

        If (DataGrid3.DataSource IsNot Nothing) Then

            ' Every bound column gets an auto-filter header cell wrapping its current header, plus
            ' a 10.2-pixel font.
            For Each column In DataGrid3.Columns

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)


            Next

        End If

        DataGrid3.RowTemplate.ReadOnly = False
        DataGrid3.RowTemplate.Height = 19
        ' The connection is released once the data is in Elenco; the grid setup below works only
        ' on the bound table.
        Cs_close(cs, Command03)
        DataGrid3.ReadOnly = False
        ' All columns start read-only, and FormattaDatagrid3 then reopens every column from index
        ' 1 except Stato, so the column at index 0 and Stato stay locked.
        For i = 0 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).ReadOnly = True
        Next

        FormattaDatagrid3()

        DataGrid3.Columns("idContatto").Visible = False
        DataGrid3.Columns("NomeSocietà").Width = 220
        DataGrid3.Columns("Indirizzo").Width = 150
        DataGrid3.Columns("Città").Width = 150
        DataGrid3.Columns("StatoOProvincia").Width = 50
        DataGrid3.Columns("StatoOProvincia").HeaderText = "Prov"
        DataGrid3.Columns("CAP").HeaderText = "CAP"

        DataGrid3.Columns("CAP").Width = 40
        ' Index 6 is expected to be the Stato field, the seventh in the SELECT list.
        DataGrid3.Columns(6).Width = 80

        DataGrid3.Columns("Codicefiscale").Width = 120
        DataGrid3.Columns("PartitaIva").Width = 120
        DataGrid3.Columns("Iban").Width = 250
        DataGrid3.Columns("Swift").Width = 140

        DataGrid3.Columns("ABI").Width = 40
        DataGrid3.Columns("CAB").Width = 40
        DataGrid3.Columns("CCORRENTE").Width = 80
        DataGrid3.Columns("CIN").Width = 40
        DataGrid3.Columns("Bic").Visible = False

        DataGrid3.Columns("Banca").Width = 120
        DataGrid3.Columns("Sportello").Width = 120
        DataGrid3.Columns("Intestatario").Width = 200
        ' Must run after binding: it either adds CStato or, on later loads, refills it from the
        ' freshly bound Stato values.
        AddComboStati()
        On Error Resume Next
        ' Resume Next here means an empty grid, or a PosDgv3 past the last row, only skips the
        ' failing statement.
        DataGrid3.Rows(0).Selected = False

        ' When PosDgv3 is set, the grid scrolls back to PosStart3 and reselects row PosDgv3, after
        ' clearing the default selection on the first visible row and on row 0.
        If IsNt(PosDgv3) = False Then

            DataGrid3.FirstDisplayedScrollingRowIndex = PosStart3
            DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid3.Rows(0).Selected = False
            DataGrid3.Rows(PosDgv3).Selected = True

        End If

        ' Keeps normal flow from falling into the L0 handler.
        Exit Sub

L0:
        Resume Next

    End Sub

    ''' <summary>
    ''' Paints every column white and Stato light yellow, then sets the editability that overrides
    ''' the all-read-only loop in RidimensionaAnagr; with Resume Next, a missing stato or DescStato
    ''' column skips only that line.
    ''' </summary>
    Private Sub FormattaDatagrid3()
        On Error Resume Next
        With DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = White
            Next
            .Columns("stato").DefaultCellStyle.BackColor = LightYellow
        End With

        DataGrid3.ReadOnly = False

        With DataGrid3
            ' Starts at 1, leaving the column at index 0 locked.
            For i = 1 To .ColumnCount - 1
                .Columns(i).ReadOnly = False
            Next
            .Columns("stato").ReadOnly = True
        End With

        DataGrid3.Columns("DescStato").Width = 150
    End Sub

#End Region

#Region "DataGrid4 Pagamenti"

    ''' <summary>
    ''' Unlike the DataGrid3 loader, no error handler is active until the selection restore at the
    ''' end, so a failing query or a bad column index raises to the caller.
    ''' </summary>
    Private Sub RidimensionaEmissioneES()

        ' Selects this distinta's rows that are non-SEPA, not yet presented and marked to issue.
        ' The INNER JOINs drop any payment lacking a matching withholding account (IdContoRF),
        ' project or either currency, while the LEFT JOINs keep payments with no contact or no
        ' account. Grid columns are addressed by position below, so adding or moving a field here
        ' shifts every index after it.
        sql = " SELECT "
        sql = sql & vbCrLf & " DF.NumeroDistinta"
        sql = sql & vbCrLf & " , DF.CodiceSia"
        sql = sql & vbCrLf & " , contatti.NomeSocietà"
        sql = sql & vbCrLf & " , DF.Intestatario"
        sql = sql & vbCrLf & " , DF.Banca"
        sql = sql & vbCrLf & " , DF.Sportello"
        sql = sql & vbCrLf & " , DF.Iban "
        sql = sql & vbCrLf & " , DF.Swift "
        sql = sql & vbCrLf & " , DF.CCorrente"
        sql = sql & vbCrLf & " , conti.ContoReport"
        sql = sql & vbCrLf & " , conti.NomeConto"
        sql = sql & vbCrLf & " , CRF.ContoReport AS CRitFisc"
        sql = sql & vbCrLf & " , CRF.NomeConto AS Expr2"
        sql = sql & vbCrLf & " , DF.NumeroPagamento"
        sql = sql & vbCrLf & " , DF.DataPresentazione"
        sql = sql & vbCrLf & " , DF.DataValuta"
        sql = sql & vbCrLf & " , DF.MaxDataFatt"
        sql = sql & vbCrLf & " , DF.TipoDocS"
        sql = sql & vbCrLf & " , DF.MaxNumFatt"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , DF.ImportoPagamento"
        sql = sql & vbCrLf & " , DF.ImportoRitenuta"
        sql = sql & vbCrLf & " , V1.Descrizione"
        sql = sql & vbCrLf & " , DF.ImportoPagamentoVal"
        sql = sql & vbCrLf & " , DF.ImportoRitenutaVal"
        sql = sql & vbCrLf & " , P.TitoloBreve"
        sql = sql & vbCrLf & " , DF.Description"
        sql = sql & vbCrLf & " , DF.Note"
        sql = sql & vbCrLf & " , DF.IdAutonumber"
        sql = sql & vbCrLf & " , DF.IDBanca"
        sql = sql & vbCrLf & " , DF.IdConto"
        sql = sql & vbCrLf & " , DF.IdFornitore"
        sql = sql & vbCrLf & " , DF.IdProgettoRendiconto"
        sql = sql & vbCrLf & " , DF.IdSedeCompetenza"
        sql = sql & vbCrLf & " , DF.IdContoRF"
        sql = sql & vbCrLf & " FROM   PagamentiDistintaDefinitiva DF "
        sql = sql & vbCrLf & " INNER JOIN conti AS CRF ON  DF.IdContoRF = CRF.IdConto "
        sql = sql & vbCrLf & " LEFT OUTER JOIN contatti ON  DF.IdFornitore = contatti.IdContatto "
        sql = sql & vbCrLf & " LEFT OUTER JOIN conti ON  DF.IdConto = conti.IdConto"
        sql = sql & vbCrLf & " INNER JOIN Progetti P ON P.ID = DF.idprogettorendiconto"
        sql = sql & vbCrLf & " INNER JOIN Valute V ON V.ID = DF.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN Valute V1 ON V1.ID = DF.IdValutaOr"
        sql = sql & vbCrLf & " Where DF.numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND Sepa = 0"
        sql = sql & vbCrLf & " AND Presentata =0"
        sql = sql & vbCrLf & " AND Emetti =1"
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  contatti.NomeSocietà"
        sql = sql & vbCrLf & " , DF.ImportoPagamento"
        sql = sql & vbCrLf & " , DF.ImportoRitenuta"

        Apri_Cs()
        Elenco = New DataTable

        Command04 = cs.CreateCommand

        Command04.CommandText = sql
        ' The statement text is kept in StringaExportDataGridView1.
        StringaExportDataGridView1 = Command04.CommandText

        Elenco.Clear()
        Elenco.Load(Command04.ExecuteReader)
        Command04.Dispose()

        DataGrid4.InitializeLifetimeService()

        Dim P3 As New BindingSource(Elenco, Nothing)

        DataGrid4.ReadOnly = False
        DataGrid4.DataSource = P3

        Dim column As DataGridViewColumn

        If (DataGrid4.DataSource IsNot Nothing) Then

            For Each column In DataGrid4.Columns

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If

        DataGrid4.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid4.ReadOnly = False

        ' Opens columns 0 to 20; FormattaDataGridView4 then sets the final editability for every
        ' column.
        For i = 0 To 20
            DataGrid4.Columns(i).ReadOnly = False
        Next
        FormattaDataGridView4()

        ' Indices follow the SELECT order, as the trailing notes show.
        DataGrid4.Columns(0).Visible = False    'DF.NumeroDistinta
        DataGrid4.Columns(1).Visible = False    'DF.CodiceSia
        DataGrid4.Columns(2).Width = 200        'contatti.NomeSocietà
        DataGrid4.Columns(3).Width = 150        'DF.Intestatario
        DataGrid4.Columns(4).Width = 150        'DF.Banca
        DataGrid4.Columns(5).Width = 250        'DF.Sportello
        DataGrid4.Columns(6).Width = 250        'DF.Iban
        DataGrid4.Columns(7).Width = 200        'DF.Swift
        DataGrid4.Columns(8).Width = 100        'DF.CCorrente
        DataGrid4.Columns(9).Visible = False    'conti.ContoReport
        DataGrid4.Columns(10).Visible = False    'conti.NomeConto
        DataGrid4.Columns(11).Width = 70        'CRF.ContoReport AS CRitFisc
        DataGrid4.Columns(12).Width = 200       'CRF.NomeConto AS Expr2
        DataGrid4.Columns(13).Visible = False   'DF.NumeroPagamento
        DataGrid4.Columns(14).Visible = False    'DF.DataPresentazione
        DataGrid4.Columns(15).Visible = False    'DF.DataValuta
        DataGrid4.Columns(16).Width = 70        'DF.MaxDataFatt
        DataGrid4.Columns(17).Width = 100        'DF.TipoDocS
        DataGrid4.Columns(18).Width = 100        'DF.MaxNumFatt
        DataGrid4.Columns(19).Width = 40        'V.Descrizione
        DataGrid4.Columns(20).Width = 90        'DF.ImportoPagamento
        DataGrid4.Columns(21).Width = 90        'DF.ImportoRitenuta
        DataGrid4.Columns(22).Width = 40        'V1.Descrizione
        DataGrid4.Columns(23).Width = 90        'DF.ImportoPagamentoVal
        DataGrid4.Columns(24).Width = 90        'DF.ImportoRitenutaVal
        DataGrid4.Columns(25).Width = 120       'P.TitoloBreve
        DataGrid4.Columns(26).Width = 280       'DF.Description

        ' Everything after Note (27) is hidden: the Id fields, which stay in the table but not on
        ' screen.
        With DataGrid4
            For i = 28 To .Columns.Count - 1
                .Columns(i).Visible = False
            Next
        End With

        With DataGrid4
            ' Hides Intestatario, Banca, Sportello, Iban and Swift after their widths were set,
            ' leaving CCorrente (8) visible; the widths take effect if these columns are shown
            ' again.
            For i = 3 To 7
                .Columns(i).Visible = False
            Next
        End With

        ' Headers are set on hidden columns too; column 6 keeps its field name, and columns 19 and
        ' 22 keep their currency description headers.
        DataGrid4.Columns(0).HeaderText = "Creditore/debitore"
        DataGrid4.Columns(1).HeaderText = "C/corrente"
        DataGrid4.Columns(2).HeaderText = "Destinatario"
        DataGrid4.Columns(3).HeaderText = "Intestatario"
        DataGrid4.Columns(4).HeaderText = "Banca Dest."
        DataGrid4.Columns(5).HeaderText = "Sportello"
        DataGrid4.Columns(7).HeaderText = "Swift"
        DataGrid4.Columns(8).HeaderText = "C/corrente"
        DataGrid4.Columns(9).HeaderText = "B Line"
        DataGrid4.Columns(10).HeaderText = "B.Line"
        DataGrid4.Columns(11).HeaderText = "BL Rit Fisc."
        DataGrid4.Columns(12).HeaderText = "BL Rit Fiscale"
        DataGrid4.Columns(13).HeaderText = ""
        DataGrid4.Columns(14).HeaderText = ""
        DataGrid4.Columns(15).HeaderText = ""
        DataGrid4.Columns(16).HeaderText = "Data Fattura"
        DataGrid4.Columns(17).HeaderText = "Tipo Doc"
        DataGrid4.Columns(18).HeaderText = "Nr. Fattura"

        DataGrid4.Columns(20).HeaderText = "Pagamento"
        DataGrid4.Columns(21).HeaderText = "Rit.Fisc."
        DataGrid4.Columns(23).HeaderText = "Imp. in valuta"
        DataGrid4.Columns(24).HeaderText = "Rit. in valuta"
        DataGrid4.Columns(25).HeaderText = "Progetto"
        DataGrid4.Columns(26).HeaderText = "Descrizione"
        DataGrid4.Columns(27).HeaderText = "Note"

        ' Amounts are right-aligned with thousands grouping and two decimals in the current
        ' culture's separators: 1234.5 shows as 1,234.50 under comma grouping and a dot decimal.
        For i = 20 To 21
            DataGrid4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid4.Columns(i).Width = 90
            DataGrid4.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' Same format for the original-currency payment and withholding.
        For i = 23 To 24
            DataGrid4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid4.Columns(i).Width = 90
            DataGrid4.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' As in RidimensionaAnagr, an empty grid or an out-of-range PosDgv4 only skips the failing
        ' statement.
        On Error Resume Next
        DataGrid4.Rows(0).Selected = False

        If IsNt(PosDgv4) = False Then
            DataGrid4.FirstDisplayedScrollingRowIndex = PosStart4
            DataGrid4.Rows(DataGrid4.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid4.Rows(0).Selected = False
            DataGrid4.Rows(PosDgv4).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' White marks the editable columns and light yellow the locked ones. The editable set is 16–18
    ''' (invoice date, document type, invoice number), 21 (withholding), 24 (withholding in
    ''' currency) and 26–27 (description, note). The read-only ranges below cover every index from 0
    ''' to the last column, so colours and ranges must be changed together.
    ''' </summary>
    Private Sub FormattaDataGridView4()

        With DataGrid4
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = LightYellow
            Next
            For i = 16 To 18
                .Columns(i).DefaultCellStyle.BackColor = White
            Next
            For i = 21 To 21

                .Columns(i).DefaultCellStyle.BackColor = White
            Next
            For i = 24 To 24

                .Columns(i).DefaultCellStyle.BackColor = White
            Next
            For i = 26 To 27
                .Columns(i).DefaultCellStyle.BackColor = White
            Next
        End With


        DataGrid4.ReadOnly = False
        With DataGrid4

            For i = 0 To 0
                .Columns(i).ReadOnly = True
            Next

            For i = 1 To 8
                .Columns(i).ReadOnly = True
            Next

            For i = 9 To 15
                .Columns(i).ReadOnly = True
            Next

            For i = 16 To 18
                .Columns(i).ReadOnly = False
            Next

            For i = 19 To 20
                .Columns(i).ReadOnly = True
            Next

            For i = 21 To 21
                .Columns(i).ReadOnly = False
            Next

            For i = 22 To 23
                .Columns(i).ReadOnly = True
            Next
            For i = 24 To 24
                .Columns(i).ReadOnly = False
            Next
            For i = 25 To 25
                .Columns(i).ReadOnly = True
            Next
            For i = 26 To 27
                .Columns(i).ReadOnly = False
            Next


            ' From 28 onward, the Id columns are all locked.
            For i = 28 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

#Region "Gestione Combo DataGrid3 Sedi Fornitori"
    ''' <summary>
    ''' On later loads CStato already exists, so only its cell values are refreshed; the first load
    ''' builds the combo column from the Stati table.
    ''' </summary>
    Private Sub AddComboStati()
        If DataGrid3.Columns("CStato") IsNot Nothing Then

            FillCella()
            DataGrid3.Columns("CStato").ReadOnly = False
            ' Display position 7 puts the combo right after Stato, data column 6.
            DataGrid3.Columns("CStato").DisplayIndex = 7

            DataGrid3.Columns("CStato").Visible = False
        Else

            Apri_Cs()

            Dim dt As DataTable = New DataTable()


            dt = New DataTable()

            ' Until the Resume Next below, an error jumps to L0 and resumes at the next statement.
            On Error GoTo L0
            Dim sql As String = "SELECT IDStato, DescStato  FROM  Stati  "

            sql = sql & vbCrLf & " ORDER by DescStato"

            Dim cmd As SqlCommand = New SqlCommand(sql, cs)
            Dim da As SqlDataAdapter = New SqlDataAdapter(cmd)

            dt.Clear()
            ' The list, ordered by name, becomes the combo's source: DescStato is shown, IDStato
            ' is the stored value, and FillCella searches this same table.
            dt.Load(cmd.ExecuteReader)

            colDonor.Name = "CStato"
            colDonor.DataSource = dt


            colDonor.DisplayMember = "DescStato"
            colDonor.ValueMember = "IDStato"

            colDonor.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            On Error Resume Next

            ' Added under Resume Next, so a failure here does not stop the width, display and fill
            ' steps.
            DataGrid3.Columns.Add(colDonor)

            colDonor.Width = 180
            ' Closes the connection opened by Apri_Cs at the top of this branch once the list is
            ' loaded.
            cs.Close()
            DataGrid3.Columns("CStato").ReadOnly = False
            DataGrid3.Columns("CStato").DisplayIndex = 7
            ' Hidden from the first load too; clicking Stato shows it (DataGrid3_CellClick).
            DataGrid3.Columns("CStato").Visible = False

            FillCella()
            ' Keeps normal flow out of the L0 handler.
            Exit Sub


L0:
            Resume Next
        End If
    End Sub

    ''' <summary>
    ''' The Stato text of each row is matched to its IDStato in its CStato cell. Rows with a null Stato are
    ''' left as they are.
    ''' </summary>
    Private Sub FillCella()
        On Error Resume Next
        If DataGrid3 Is Nothing Then Exit Sub
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        On Error Resume Next
        DataGrid3.Rows(0).Selected = True

        Dim i As Integer = 0

        ' Each row is selected while it is processed and deselected afterward, so no row is left
        ' selected at the end.
        For i = 0 To DataGrid3.RowCount - 1
            DataGrid3.Rows(i).Selected = True
            Dim Riga As System.Windows.Forms.DataGridViewRow = DataGrid3.Rows(i)

            If IsNt(DataGrid3.Rows(i).Cells("Stato").Value) = False Then
                Stringa = DataGrid3.Rows(i).Cells("Stato").Value

                ' If CStato is not a combo cell, the cast fails and Resume Next skips that row.
                Dim Cell3 As DataGridViewComboBoxCell = Riga.Cells("CStato")
                ' Single quotes are doubled for the filter expression, so a Stato of Cote d'Ivoire
                ' becomes DescStato = 'Cote d''Ivoire'; only the first match is used, and with no
                ' match the cell keeps its value.
                Dim Trovate() As DataRow = CType(colDonor.DataSource, DataTable).Select("DescStato = '" & Replace(Stringa, "'", "''") & "'")
                If Trovate.Length > 0 Then Cell3.Value = Trovate(0)("IDStato")
            End If

            DataGrid3.Rows(i).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Runs on each edit start in DataGrid3; the combo's commit handler is attached only while
    ''' NomeCellaAnagr is CStato.
    ''' </summary>
    Private Sub DataGrid3_EditingControlShowing _
       (ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) _
            Handles DataGrid3.EditingControlShowing

        If NomeCellaAnagr = "CStato" Then


            '------------------------------------------------------------
            ' Intercept event handler for ComboBox...
            '------------------------------------------------------------
            Dim cbo As ComboBox = CType(e.Control, ComboBox)

            If (Not (cbo Is Nothing)) Then
                ' Remove an existing event-handler, if present, to avoid 
                ' adding multiple handlers when the editing control is reused.
                RemoveHandler cbo.SelectionChangeCommitted, _
                    New EventHandler(AddressOf ComboBox_SelectionChangeCommitted)

                ' Add the event handler. 
                AddHandler cbo.SelectionChangeCommitted, _
                    New EventHandler(AddressOf ComboBox_SelectionChangeCommitted)
            End If

        End If

    End Sub

#End Region



#End Region


End Class
