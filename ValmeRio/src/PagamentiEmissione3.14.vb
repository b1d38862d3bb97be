Imports System.Data.SqlClient

Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

#Region "Documenti CVS"

    ''' <summary>
    ''' Fills the CVS grid with the manual payment rows, hides, sizes, labels, formats and colours
    ''' its columns by position, and puts the scroll position and selected row back to where they
    ''' were before the refresh.
    ''' </summary>
    Private Sub RidimensionaCsv()
        ' Any failing statement below is skipped and execution continues with the next one, so a
        ' missing column or an empty grid does not stop the rest of the layout from being applied.
        On Error Resume Next
        ' The SELECT order fixes the grid column indexes used later: 0 to 14 are payment and
        ' invoice data, 15 to 26 are the CVS fields, and 27 onward are the ids.
        sql = " SELECT"
        sql += vbCrLf & " C.Nomesocietà  AS CreditorePD"
        sql += vbCrLf & " , FEPT.Intestatario  "
        sql += vbCrLf & " , P.Titolobreve as progetto"
        sql += vbCrLf & " , FEPT.NumeroFattura  "
        sql += vbCrLf & " , FEPT.DataFattura  "
        sql += vbCrLf & " , FEPT.Description  "
        sql += vbCrLf & " , V.Descrizione"
        sql += vbCrLf & " , FEPT.ImportoPagamento  "
        sql += vbCrLf & " , FEPT.ImportoRitenuta  "
        sql += vbCrLf & " , FEPT.TassoC  "
        sql += vbCrLf & " , FEPT.ImportoPagamentoVal  "
        sql += vbCrLf & " , FEPT.ImportoRitenutaVal  "
        sql += vbCrLf & " , FEPT.NumeroDistinta  "
        sql += vbCrLf & " , FEPT.Estero  "
        sql += vbCrLf & " , FEPT.Manuale  "

        ' These twelve names are unqualified, so SQL Server resolves each one to the joined table
        ' that has a column of that name. They become grid positions 15 to 26, the only editable
        ' block.
        sql += vbCrLf & "  , BancaCVS  "
        sql += vbCrLf & "  , TipoDocS  "
        sql += vbCrLf & "  , CausCVS  "
        sql += vbCrLf & "  , PaeseBen  "
        sql += vbCrLf & "  , DataDocCVS  "
        sql += vbCrLf & "  , DataDogana  "
        sql += vbCrLf & "  , TariffaDog  "
        sql += vbCrLf & "  , IndDechiarazione  "
        sql += vbCrLf & "  , TipoResa  "
        sql += vbCrLf & "  , ImpScaricoCVS  "
        sql += vbCrLf & "  , SpeseCif  "
        sql += vbCrLf & "  , NumCVS  "

        ' The id columns land at position 27 and beyond and are hidden by the loop near the end of
        ' this method.
        sql += vbCrLf & " , FEPT.IdFornitore"
        sql += vbCrLf & " , FEPT.IdStato  "
        sql += vbCrLf & " , FEPT.IdNum  "
        sql += vbCrLf & " , FEPT.IDBanca  "
        sql += vbCrLf & " , FEPT.IdSedeCompetenza  "
        sql += vbCrLf & " , FEPT.IdContoRF  "
        sql += vbCrLf & " , FEPT.IdContoD  "
        sql += vbCrLf & " , FEPT.IdContoF  "
        sql += vbCrLf & " , FEPT.IdScadenziario  "
        sql += vbCrLf & " , FEPT.Iddebito  "
        sql += vbCrLf & " , FEPT.idTransazione  "
        sql += vbCrLf & " FROM"
        sql += vbCrLf & " FornitoriPreparaPagamentiManServer FEPT"
        ' LEFT joins keep a payment row even when its supplier, project or currency has no match,
        ' so those display cells are just left empty.
        sql += vbCrLf & " Left JOIN Contatti C ON C.IdContatto = FEPT.IdFornitore"
        sql += vbCrLf & " Left Join Progetti P On P.Id=FEPT.idprogettorendiconto"
        sql += vbCrLf & " Left Join Valute V on V.ID = FEPT.IdValuta"
        ' Only rows flagged as manual are listed, the same filter the registry grid below uses.
        sql += vbCrLf & " WHERE FEPT.Manuale  = 1 "
        ' When a bank filter is set, its value is appended as text to the query, so only that
        ' bank's rows are loaded.
        If Not IsNt(C_BancaFiltra) Then
            sql += vbCrLf & "AND FEPT.IDBanca = " & C_BancaFiltra
        End If
        ' Sorting by creditor, then invoice date and number, then project keeps each creditor's
        ' invoices together in date order.
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " C.Nomesocietà  "
        sql += vbCrLf & " , FEPT.DataFattura  "
        sql += vbCrLf & " , FEPT.NumeroFattura  "

        sql += vbCrLf & " , P.Titolobreve"
        ' Apri_Cs must run before CreateCommand, because the command is created on the form-level
        ' connection cs.
        Apri_Cs()
        Elenco = New DataTable

        Command03 = cs.CreateCommand()
        Command03.CommandText = sql

        ' The exact query text that filled this grid is kept in a form-level field.
        StringaExportDataGridCVS = Command03.CommandText


        Elenco.Clear()
        ' Load reads every row from the reader before returning, so the connection can be closed
        ' afterwards while the grid keeps working on the in-memory table.
        Elenco.Load(Command03.ExecuteReader)
        Command03.Dispose()
        DataGridCVS.InitializeLifetimeService()
        ' Binding through a BindingSource with no data member shows the table's own columns, in
        ' SELECT order.
        Dim binding As New BindingSource(Elenco, Nothing)
        DataGridCVS.ReadOnly = False
        DataGridCVS.DataSource = binding

        If Not (DataGridCVS.DataSource Is Nothing) Then
            For Each col As DataGridViewColumn In DataGridCVS.Columns
                ' Each header cell is wrapped in an auto-filter header, which keeps the original
                ' header's settings and adds the drop-down filter.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)


            Next col
        End If
        DataGridCVS.RowTemplate.ReadOnly = False
        DataGridCVS.RowTemplate.Height = 19
        ' Closing here is possible because the table already holds all the rows.
        Cs_close(cs, Command03)

        DataGridCVS.ReadOnly = False

        ' The colour and read-only rules are applied before the widths and headers that follow.
        FormattaDataGridCVS()

        ' Widths go by index, so adding or reordering a column in the SELECT shifts every setting
        ' below it.
        DataGridCVS.Columns(0).Visible = False
        DataGridCVS.Columns(1).Width = 180
        DataGridCVS.Columns(2).Width = 150
        DataGridCVS.Columns(3).Width = 80
        DataGridCVS.Columns(4).Width = 70
        DataGridCVS.Columns(5).Visible = False
        DataGridCVS.Columns(6).Width = 40
        DataGridCVS.Columns(7).Visible = False
        DataGridCVS.Columns(8).Visible = False
        DataGridCVS.Columns(9).Width = 90
        DataGridCVS.Columns(10).Width = 90
        DataGridCVS.Columns(11).Width = 90
        DataGridCVS.Columns(12).Visible = False
        DataGridCVS.Columns(13).Visible = False
        DataGridCVS.Columns(14).Visible = False
        DataGridCVS.Columns(15).Width = 80
        DataGridCVS.Columns(16).Width = 80
        DataGridCVS.Columns(17).Width = 80
        DataGridCVS.Columns(18).Width = 80
        DataGridCVS.Columns(19).Width = 70
        DataGridCVS.Columns(20).Width = 70
        DataGridCVS.Columns(21).Width = 80
        DataGridCVS.Columns(22).Width = 80
        DataGridCVS.Columns(23).Width = 80
        DataGridCVS.Columns(24).Width = 90
        DataGridCVS.Columns(25).Width = 90
        DataGridCVS.Columns(26).Width = 80

        ' Headers also go by index: 0 is the creditor name, 6 is the currency description and 9 is
        ' the exchange rate TassoC.
        DataGridCVS.Columns(0).HeaderText = "Creditore"
        DataGridCVS.Columns(1).HeaderText = "Intestatario"
        DataGridCVS.Columns(2).HeaderText = "Progetto"
        DataGridCVS.Columns(3).HeaderText = "N.Fatt."
        DataGridCVS.Columns(4).HeaderText = "Data F."
        DataGridCVS.Columns(5).HeaderText = "Descrizione"
        DataGridCVS.Columns(6).HeaderText = "Val."
        DataGridCVS.Columns(7).HeaderText = "Imp.Pag.to"
        DataGridCVS.Columns(8).HeaderText = "Ritenuta"
        DataGridCVS.Columns(9).HeaderText = "Cambio"
        DataGridCVS.Columns(10).HeaderText = "Imp Pag. in Valuta"
        DataGridCVS.Columns(11).HeaderText = "Ritenuta in Valuta"
        DataGridCVS.Columns(12).HeaderText = "Nr. Temp. Distinta"

        DataGridCVS.Columns(15).HeaderText = "Banca CVS"
        DataGridCVS.Columns(16).HeaderText = "Tipo DCS"
        DataGridCVS.Columns(17).HeaderText = "Caus."
        DataGridCVS.Columns(18).HeaderText = "Paese Or."
        DataGridCVS.Columns(19).HeaderText = "Data Doc."
        DataGridCVS.Columns(20).HeaderText = "Data Dog."
        DataGridCVS.Columns(21).HeaderText = "Tariffa"
        DataGridCVS.Columns(22).HeaderText = "Dich. Emessa(D/N)"
        DataGridCVS.Columns(23).HeaderText = "Cif/Fob"
        DataGridCVS.Columns(24).HeaderText = "Importo Dic Val."
        DataGridCVS.Columns(25).HeaderText = "Spese Cif"
        DataGridCVS.Columns(26).HeaderText = "Num Cvs"

        ' These assignments overwrite the ones just above, so the headers shown are these, for
        ' example column 22 ends up as "Dich.Emessa(D/N)".
        DataGridCVS.Columns(15).HeaderText = "Banca CVS"
        DataGridCVS.Columns(16).HeaderText = "Tipo DCS"
        DataGridCVS.Columns(17).HeaderText = "Caus."
        DataGridCVS.Columns(18).HeaderText = "Paese Or."
        DataGridCVS.Columns(19).HeaderText = "Data Doc."
        DataGridCVS.Columns(20).HeaderText = "Data Dog."
        DataGridCVS.Columns(21).HeaderText = "Tariffa"
        DataGridCVS.Columns(22).HeaderText = "Dich.Emessa(D/N)"
        DataGridCVS.Columns(23).HeaderText = "Cif/Fob"
        DataGridCVS.Columns(24).HeaderText = "Importo Dic. Val."
        DataGridCVS.Columns(25).HeaderText = "Spese Cif"
        DataGridCVS.Columns(26).HeaderText = "Num Cvs"

        ' Every column from 27 up is hidden, however many id columns the query returns, for
        ' example 27 to 37 for the eleven ids selected above.
        For i = 27 To DataGridCVS.ColumnCount - 1
            DataGridCVS.Columns(i).Visible = False

        Next

        ' Amounts get two decimals with thousands grouping, so 1234.5 shows as 1,234.50 in an
        ' Italian locale as 1.234,50.
        For i = 7 To 8
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 90
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' The exchange rate gets four decimals, so 1.23456 shows as 1.2346, and the narrower width
        ' of 60 replaces the 90 set earlier.
        For i = 9 To 9
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 60
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next


        For i = 10 To 11
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 90
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        For i = 24 To 25
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 90
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next


        ' Ripristina
        On Error Resume Next
        ' Binding selects the first row by default, so it is cleared before the saved selection is
        ' put back.
        DataGridCVS.Rows(0).Selected = False

        ' PosStart1 is the row scrolled to the top and PosDgv1 the row to select. For example,
        ' with 40 and 45 the grid opens with row 40 at the top and row 45 highlighted.
        If Not IsNt(PosDgv1) Then
            DataGridCVS.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridCVS.Rows(DataGridCVS.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCVS.Rows(0).Selected = False
            DataGridCVS.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
        Resume Next
    End Sub


    ''' <summary>
    ''' Light yellow marks read-only columns and white marks editable ones. Only the CVS block, 15
    ''' to 26, can be edited, and this code assumes the grid has at least 27 columns.
    ''' </summary>
    Private Sub FormattaDataGridCVS()
        With DataGridCVS
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            ' The white range must match the editable range set below.
            For i = 15 To 26
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

        End With

        DataGridCVS.ReadOnly = False

        With DataGridCVS
            ' Payment and invoice columns stay read-only even though the grid itself is editable,
            ' because a column-level setting overrides the grid-level one.
            For i = 0 To 14
                .Columns(i).ReadOnly = True
            Next

            For i = 15 To 26
                .Columns(i).ReadOnly = False
            Next

            For i = 27 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With


    End Sub

#End Region

#Region " Anagrafiche "

    ''' <summary>
    ''' Loads the bank and address details of every creditor that has manual payments into
    ''' DataGrid3, sets the headers once, adds the country combo column and restores the saved
    ''' selection.
    ''' </summary>
    Private Sub RidimensionaAnagr()
        On Error Resume Next
        sql = " SELECT"
        ' Every selected column is repeated in the GROUP BY, which turns the query into a distinct
        ' list: a creditor with several payments appears once for each different set of details.
        sql += vbCrLf & "  FEPT.NomeSocietà "
        sql += vbCrLf & " ,  FEPT.Intestatario  "
        sql += vbCrLf & " , FEPT.Indirizzo  "
        sql += vbCrLf & " , FEPT.Città  "
        sql += vbCrLf & " , FEPT.StatoOProvincia  "
        sql += vbCrLf & " , FEPT.CAP  "
        sql += vbCrLf & " , C.DescStato as Stato  "
        sql += vbCrLf & " , FEPT.Iban  "
        sql += vbCrLf & " , FEPT.ABI  "
        sql += vbCrLf & " , FEPT.Cab  "
        sql += vbCrLf & " , FEPT.CCorrente  "
        sql += vbCrLf & " , FEPT.Cin  "
        sql += vbCrLf & " , FEPT.SWIFT  "
        sql += vbCrLf & " , FEPT.Banca  "
        sql += vbCrLf & " , FEPT.Sportello  "
        sql += vbCrLf & " , FEPT.Codicefiscale  "
        sql += vbCrLf & " , FEPT.PartitaIva  "
        sql += vbCrLf & " , FEPT.IdFornitore"
        sql += vbCrLf & " , FEPT.IdStato  "

        sql += vbCrLf & " FROM"
        sql += vbCrLf & " FornitoriPreparaPagamentiManServer FEPT"
        ' The INNER join drops any payment whose IdStato has no row in Stati, so those creditors
        ' are not listed.
        sql += vbCrLf & " INNER Join Stati C ON C.idStato= FEPT.IdStato"
        sql += vbCrLf & " WHERE FEPT.Manuale  = 1 "
        If Not IsNt(C_BancaFiltra) Then
            sql += vbCrLf & "AND FEPT.IDBanca = " & C_BancaFiltra
        End If
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & "  FEPT.NomeSocietà "
        sql += vbCrLf & " ,  FEPT.Intestatario  "
        sql += vbCrLf & " , FEPT.Indirizzo  "
        sql += vbCrLf & " , FEPT.Città  "
        sql += vbCrLf & " , FEPT.StatoOProvincia  "
        sql += vbCrLf & " , FEPT.CAP  "
        sql += vbCrLf & " , C.DescStato  "
        sql += vbCrLf & " , FEPT.Iban  "
        sql += vbCrLf & " , FEPT.ABI  "
        sql += vbCrLf & " , FEPT.Cab  "
        sql += vbCrLf & " , FEPT.CCorrente  "
        sql += vbCrLf & " , FEPT.Cin  "
        sql += vbCrLf & " , FEPT.SWIFT  "
        sql += vbCrLf & " , FEPT.Banca  "
        sql += vbCrLf & " , FEPT.Sportello  "
        sql += vbCrLf & " , FEPT.Codicefiscale  "
        sql += vbCrLf & " , FEPT.PartitaIva  "
        sql += vbCrLf & " , FEPT.IdFornitore"
        sql += vbCrLf & " , FEPT.IdStato  "

        ' Rows are ordered by account holder, not by company name as in the CVS grid.
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & "   FEPT.Intestatario  "
        Apri_Cs()
        ' Elenco is shared with the CVS grid method. Making a new table leaves the other grid
        ' bound to its own earlier table.
        Elenco = New DataTable

        Command01 = cs.CreateCommand()
        Command01.CommandText = sql

        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)

        Command01.Dispose()
        DataGrid3.InitializeLifetimeService()
        Dim binding As New BindingSource(Elenco, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = binding

        If Not (DataGrid3.DataSource Is Nothing) Then
            For Each col As DataGridViewColumn In DataGrid3.Columns

                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)

                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next col

        End If

        With DataGrid3
            .RowTemplate.ReadOnly = False
            .RowTemplate.Height = 19
        End With


        Cs_close(cs, Command01)
        DataGrid3.ReadOnly = False
        ' The flag makes headers, widths and hidden ids get set only on the first load. Later
        ' refreshes keep the layout already on the grid.
        If Fatto = False Then

            ' On the first load the combo column has not been added yet, so this lookup fails and
            ' the failure is skipped.
            DataGrid3.Columns("CStato").Visible = False
            DataGrid3.Columns("NomeSocietà").HeaderText = "Creditore"
            DataGrid3.Columns("Intestatario").HeaderText = "Intestatario"
            DataGrid3.Columns("Indirizzo").HeaderText = "Indirizzo"
            DataGrid3.Columns("Città").HeaderText = "Città"
            DataGrid3.Columns("StatoOProvincia").HeaderText = "PROV"
            DataGrid3.Columns("CAP").HeaderText = "CAP"
            DataGrid3.Columns("Stato").HeaderText = "Stato"
            DataGrid3.Columns("Iban").HeaderText = "IBAN"
            DataGrid3.Columns("ABI").HeaderText = "ABI"
            DataGrid3.Columns("Cab").HeaderText = "CAB"
            DataGrid3.Columns("CCorrente").HeaderText = "C/Corrente"
            DataGrid3.Columns("Cin").HeaderText = "CIN"
            DataGrid3.Columns("SWIFT").HeaderText = "SWIFT"
            DataGrid3.Columns("Banca").HeaderText = "Banca"
            DataGrid3.Columns("Sportello").HeaderText = "Sportello"
            DataGrid3.Columns("Codicefiscale").HeaderText = "Codice Fisc."
            DataGrid3.Columns("PartitaIva").HeaderText = "P.Iva"


            DataGrid3.Columns("NomeSocietà").Width = 150
            DataGrid3.Columns("Intestatario").Width = 150
            DataGrid3.Columns("Indirizzo").Width = 150
            DataGrid3.Columns("Città").Width = 120
            DataGrid3.Columns("StatoOProvincia").Width = 50
            DataGrid3.Columns("CAP").Width = 50
            DataGrid3.Columns("Stato").Width = 150
            DataGrid3.Columns("Iban").Width = 180
            DataGrid3.Columns("ABI").Width = 60
            DataGrid3.Columns("Cab").Width = 60
            DataGrid3.Columns("CCorrente").Width = 120
            DataGrid3.Columns("Cin").Width = 40
            DataGrid3.Columns("SWIFT").Width = 180
            DataGrid3.Columns("Banca").Width = 150
            DataGrid3.Columns("Sportello").Width = 150
            DataGrid3.Columns("Codicefiscale").Width = 140
            DataGrid3.Columns("PartitaIva").Width = 150

            ' The ids stay in the table, hidden, because FillCella reads IdStato from each row.
            DataGrid3.Columns("IdFornitore").Visible = False
            DataGrid3.Columns("IdStato").Visible = False

            FormattaDataGrid3()
            Fatto = True
        End If
        ' Runs on every load, so the combo values are filled again for the new rows.
        AddComboStati()

        ' The combo column is hidden again after AddComboStati has placed it, so the text column
        ' Stato is the one shown.
        DataGrid3.Columns("CStato").Visible = False

        ' Ripristina
        On Error Resume Next
        ' Same restore as in the CVS grid, using PosStart3 and PosDgv3 for this grid.
        DataGrid3.Rows(0).Selected = False

        If Not IsNt(PosDgv3) Then
            DataGrid3.FirstDisplayedScrollingRowIndex = PosStart3
            DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid3.Rows(0).Selected = False
            DataGrid3.Rows(PosDgv3).Selected = True
        End If

        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' All columns are painted yellow first, then the first eighteen (the displayed details plus
    ''' IdFornitore) are painted white, which leaves IdStato and any later column yellow.
    ''' </summary>
    Private Sub FormattaDataGrid3()
        With DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            For i = 0 To 17
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next


            ' The country combo is tinted light blue to set it apart.
            .Columns("CStato").DefaultCellStyle.BackColor = Color.LightBlue
        End With


        DataGrid3.ReadOnly = False
        With DataGrid3

            ' Unlike the CVS grid, every column of this grid can be edited.
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = False
            Next
            DataGrid3.Columns("CStato").ReadOnly = False

        End With

    End Sub

    ''' <summary>
    ''' Adds the country combo column only once. On later calls it just refills the values and puts
    ''' the column back in place.
    ''' </summary>
    Private Sub AddComboStati()
        ' A column named CStato already exists, so the Stati table is not queried again.
        If DataGrid3.Columns("CStato") IsNot Nothing Then
            FillCella()
            DataGrid3.Columns("CStato").ReadOnly = False
            DataGrid3.Columns("CStato").DisplayIndex = 7
            DataGrid3.Columns("CStato").Visible = False
            Exit Sub
        End If

        ' The lookup opens the shared connection and closes it itself, near the end of this
        ' method.
        Apri_Cs()
        Dim dt As New DataTable
        dt = New DataTable
        ' Any error jumps to L0, whose Resume Next continues at the statement after the one that
        ' failed.
        On Error GoTo L0
        Dim sql As String = "SELECT IDStato, DescStato " &
            " FROM  Stati  "
        sql &= vbCrLf & " ORDER by DescStato"
        Dim cmd As New System.Data.SqlClient.SqlCommand(sql, cs)
        Dim da As New System.Data.SqlClient.SqlDataAdapter(cmd)
        dt.Clear()
        dt.Load(cmd.ExecuteReader)

        ' The cell value holds IDStato while the cell shows DescStato. A row whose IdStato is 5
        ' shows the name of Stati row 5.
        colDescStato.Name = "CStato"
        colDescStato.DataSource = dt
        colDescStato.DisplayMember = "DescStato"
        colDescStato.ValueMember = "IDStato"
        colDescStato.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        On Error Resume Next
        ' Under Resume Next, a failure to add the column does not stop the width, position and
        ' fill steps that follow.
        DataGrid3.Columns.Add(colDescStato)

        colDescStato.Width = 180
        cs.Close()

        DataGrid3.Columns("CStato").ReadOnly = False
        ' Display index 7 puts the combo right after the Stato text column, which sits at position
        ' 6 in the query.
        DataGrid3.Columns("CStato").DisplayIndex = 7
        FillCella()
        Exit Sub

L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' This walks every row and, when the Stato column has text, sets that row's CStato cell from IdStato.
    ''' Each row is selected while it is processed and deselected afterwards. Errors on a single row
    ''' are skipped.
    ''' </summary>
    Private Sub FillCella()
        ' The handler is set before the Nothing check, so even the empty-grid checks cannot raise
        ' an error to the caller.
        On Error Resume Next
        If DataGrid3 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid3.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        ' The first row is selected at the start so that the loop starts from a selected row.
        DataGrid3.Rows(0).Selected = True
        Dim r0 As Integer = 0
        For r0 = 0 To DataGrid3.RowCount - 1
            DataGrid3.Rows(r0).Selected = True

            Dim R As DataGridViewRow = DataGrid3.Rows(r0)
            currCell = DataGrid3.Rows(r0).Cells("Stato").Value
            Dim myCb As ComboBox = CType(currCell, ComboBox)
            ' Only rows with a country text get a combo value, and those without one keep an empty
            ' combo cell.
            If Not IsNt(DataGrid3.Rows(r0).Cells("Stato").Value) Then
                Stringa = DataGrid3.Rows(r0).Cells("Stato").Value

                Dim dropCell As System.Windows.Forms.DataGridViewComboBoxCell = R.Cells("CStato")
                ' IdStato comes from the same Stati join that produced the Stato text, so the
                ' combo shows the same country as the text column.
                dropCell.Value = R.Cells("IdStato").Value
            End If

            DataGrid3.Rows(r0).Selected = False


        Next

    End Sub

    ''' <summary>
    ''' Runs each time a cell editor opens. For the country combo column, it makes sure a change the
    ''' user selects is handled as soon as it is committed.
    ''' </summary>
    Private Sub DataGrid3_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGrid3.EditingControlShowing

        ' NomeCellaAnagr is set elsewhere and names the column being edited.
        If NomeCellaAnagr = "CStato" Then
            Dim cb As ComboBox = e.Control
            If cb IsNot Nothing Then
                ' The grid reuses the same editing ComboBox for later edits, so the handler is
                ' removed before being added again. Without this, each edit would add one more
                ' handler and a single choice would be handled several times.
                RemoveHandler cb.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted
                AddHandler cb.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted

            End If
        End If

    End Sub

#End Region

End Class
