' Loads the payment lines of the current distinta into two editable grids, then sets which columns
' show, how wide they are, how they are labelled and which ones the user may edit. Ridimensiona
' first fills missing IBAN or SWIFT values in FornitoriEmettiPagamenti with a placeholder. It then
' reads the unpaid, unpresented lines, filtered by P_Sepa, into DataGrid1. RidimensionaEmissione
' reads the SEPA lines of PagamentiDistintaDefinitiva that are marked for issue into DataGrid2.
' Both share Elenco, Command01, cs and the SQL text in piattaforma.sql, and both follow the same
' order: load, bind, format by column position, close, then restore the saved scroll position and
' selected row.
Imports System.Data.SqlClient
Imports piattaforma = ValmeRio.VariabiliComuni


Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column positions used below follow the SELECT order: 0 NumeroDistinta, 2 NomeSocietà, 5
    ''' Iban, 14-15 MaxDataFatt and MaxNumFatt, 17-18 and 20-21 the payment and withholding amounts,
    ''' 22 TitoloBreve, 23 Description, 24 Note, and 25 onward the Id fields. Adding or moving a
    ''' field in the query shifts every index here and in FormattaDataGridView1.
    ''' </summary>
    Private Sub RidimensionaEmissione()

        piattaforma.sql = " SELECT "
        piattaforma.sql = piattaforma.sql & vbCrLf & " DF.NumeroDistinta"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.CodiceSia"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , contatti.NomeSocietà"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.Intestatario"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.Banca"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.Iban "
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.CCorrente"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , conti.ContoReport"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , conti.NomeConto"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , CRF.ContoReport AS CRitFisc"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , CRF.NomeConto AS Expr2"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.NumeroPagamento"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.DataPresentazione"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.DataValuta"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.MaxDataFatt"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.MaxNumFatt"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , V.Descrizione"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.ImportoPagamento"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.ImportoRitenuta"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , V1.Descrizione"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.ImportoPagamentoVal"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.ImportoRitenutaVal"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , P.TitoloBreve"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.Description"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.Note"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IdAutonumber"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IDBanca"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IdConto"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IdFornitore"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IdProgettoRendiconto"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IdSedeCompetenza"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.IdContoRF"
        piattaforma.sql = piattaforma.sql & vbCrLf & " FROM   PagamentiDistintaDefinitiva DF "
        ' The INNER JOINs on CRF, Progetti and both Valute aliases drop any line whose withholding
        ' account, project, currency or original currency has no match. The LEFT JOINs keep lines
        ' with no supplier contact or no account and show NULL names for them.
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN conti AS CRF ON  DF.IdContoRF = CRF.IdConto "
        piattaforma.sql = piattaforma.sql & vbCrLf & " LEFT OUTER JOIN contatti ON  DF.IdFornitore = contatti.IdContatto "
        piattaforma.sql = piattaforma.sql & vbCrLf & " LEFT OUTER JOIN conti ON  DF.IdConto = conti.IdConto"
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN Progetti P ON P.ID = DF.idprogettorendiconto"
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN Valute V ON V.ID = DF.IdValuta"
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN Valute V1 ON V1.ID = DF.IdValutaOr"
        ' Id_Distinta is concatenated unquoted, so it must hold a numeric value. The three flags
        ' then keep only SEPA lines that are not yet presented and are marked for issue.
        piattaforma.sql = piattaforma.sql & vbCrLf & " Where DF.numerodistinta = " & piattaforma.Id_Distinta & ""
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND Sepa = 1"
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND Presentata =0"
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND Emetti =1"
        piattaforma.sql = piattaforma.sql & vbCrLf & " ORDER BY"
        piattaforma.sql = piattaforma.sql & vbCrLf & "  contatti.NomeSocietà"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.ImportoPagamento"
        piattaforma.sql = piattaforma.sql & vbCrLf & " , DF.ImportoRitenuta"


        Apri_Cs()

        ' A new DataTable is built on each call, so the grid never mixes in rows from the previous
        ' load.
        Elenco = New DataTable

        Command01 = cs.CreateCommand()

        Command01.CommandText = sql
        StringaExportDataGridView1 = Command01.CommandText
        Elenco.Clear()
        ' The reader's rows are copied into Elenco. After this the grid works from the table, not
        ' the connection, which is why cs can be closed further down without emptying the grid.
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs

        Dim column As DataGridViewColumn
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                ' GraphicsUnit.Pixel makes 10.2 a pixel size rather than a point size, so the text
                ' fits the 19-pixel row height set next.
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        ' Grid-level ReadOnly is cleared and columns 0-20 are all opened here.
        ' FormattaDataGridView1 then locks the ones that must not change. It never touches columns
        ' 1 and 2, so those stay editable.
        DataGrid2.ReadOnly = False
        For i = 0 To 20
            DataGrid2.Columns(i).ReadOnly = False
        Next

        Call FormattaDataGridView1()

        With DataGrid2
            ' Columns 4-6 (Banca, Iban, CCorrente) are hidden. The widths given to them below only
            ' matter if they are shown again.
            For i = 4 To 6
                .Columns(i).Visible = False
            Next i
        End With


        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Visible = False

        DataGrid2.Columns(2).Width = 200
        DataGrid2.Columns(3).Width = 150
        DataGrid2.Columns(4).Width = 150
        DataGrid2.Columns(5).Width = 250
        DataGrid2.Columns(6).Width = 100
        DataGrid2.Columns(7).Visible = False
        DataGrid2.Columns(8).Visible = False
        DataGrid2.Columns(9).Width = 70
        DataGrid2.Columns(10).Width = 200
        DataGrid2.Columns(11).Visible = False
        DataGrid2.Columns(12).Visible = False
        DataGrid2.Columns(13).Visible = False
        DataGrid2.Columns(14).Width = 70
        DataGrid2.Columns(15).Width = 100
        DataGrid2.Columns(16).Width = 40
        DataGrid2.Columns(17).Width = 90
        DataGrid2.Columns(18).Width = 90
        DataGrid2.Columns(19).Width = 40
        DataGrid2.Columns(20).Width = 90
        DataGrid2.Columns(21).Width = 90
        DataGrid2.Columns(22).Width = 120
        DataGrid2.Columns(23).Width = 220

        With DataGrid2
            ' Hides everything after Note (24), including all the Id columns.
            For i = 25 To .Columns.Count - 1
                .Columns(i).Visible = False
            Next i
        End With

        ' Headers are assigned by position. Columns 16 and 19-21 keep the field names returned by
        ' the query.
        DataGrid2.Columns(0).HeaderText = "Creditore/debitore"
        DataGrid2.Columns(1).HeaderText = "C/corrente"
        DataGrid2.Columns(2).HeaderText = "Destinatario"
        DataGrid2.Columns(3).HeaderText = "Intestatario"
        DataGrid2.Columns(4).HeaderText = "Banca Dest."
        DataGrid2.Columns(5).HeaderText = "Iban"
        DataGrid2.Columns(6).HeaderText = "C/corrente"
        DataGrid2.Columns(7).HeaderText = "B Line"
        DataGrid2.Columns(8).HeaderText = "B.Line"
        DataGrid2.Columns(9).HeaderText = "BL Rit Fisc."
        DataGrid2.Columns(10).HeaderText = "BL Rit Fiscale"
        DataGrid2.Columns(11).HeaderText = ""
        DataGrid2.Columns(12).HeaderText = ""
        DataGrid2.Columns(13).HeaderText = ""
        DataGrid2.Columns(14).HeaderText = "Ultima DF"
        DataGrid2.Columns(15).HeaderText = "Ultima fatt"
        DataGrid2.Columns(17).HeaderText = "Pagamento"
        DataGrid2.Columns(18).HeaderText = "Rit.Fisc."
        DataGrid2.Columns(22).HeaderText = "Progetto"
        DataGrid2.Columns(23).HeaderText = "Descrizione"
        DataGrid2.Columns(24).HeaderText = "Note"


        With DataGrid2
            ' Amounts are right-aligned with grouping and two decimals, so 1234.5 shows as
            ' 1,234.50, with separators taken from the current culture.
            For i = 17 To 18
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(i).Width = 90
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next i
        End With
        With DataGrid2
            For i = 20 To 21
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(i).Width = 90
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next i
        End With

        ' From here on, errors are skipped. With an empty result Rows(0) does not exist, and a
        ' saved index past the new row count would also fail, yet the method still completes.
        On Error Resume Next
        ' Clears any selection on the first row so that only the restored row ends up selected.
        DataGrid2.Rows(0).Selected = False
        ' Unless IsNt reports PosDgv2, the grid scrolls back to PosStart2 and reselects row
        ' PosDgv2, keeping the user's place across reloads.
        If Not IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False

            DataGrid2.Rows(PosDgv2).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Expects DataGrid2 to hold at least 25 columns in RidimensionaEmissione's order; with fewer,
    ''' the fixed indices raise an error. Every column starts light yellow, and only 14-15, 18, 21
    ''' and 23-24 turn white. These are the same columns left editable below: last invoice date and
    ''' number, the two withholding amounts, description and note.
    ''' </summary>
    Private Sub FormattaDataGridView1()

        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End With
        With DataGrid2
            For i = 14 To 15
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
        With DataGrid2
            For i = 18 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
        With DataGrid2
            For i = 21 To 21
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
        With DataGrid2
            For i = 23 To 24
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With

        ' Grid-level ReadOnly is switched off first so that the per-column flags that follow
        ' decide which cells can be edited.
        DataGrid2.ReadOnly = False
        With DataGrid2
            For i = 0 To 0
                .Columns(i).ReadOnly = True
            Next
        End With
        With DataGrid2
            For i = 3 To 6
                .Columns(i).ReadOnly = True
            Next
        End With
        With DataGrid2
            For i = 7 To 13
                .Columns(i).ReadOnly = True
            Next
        End With
        With DataGrid2
            For i = 14 To 15
                .Columns(i).ReadOnly = False
            Next
        End With
        With DataGrid2
            For i = 16 To 17
                .Columns(i).ReadOnly = True
            Next
        End With
        With DataGrid2
            For i = 18 To 18
                .Columns(i).ReadOnly = False
            Next
        End With
        With DataGrid2
            For i = 19 To 20
                .Columns(i).ReadOnly = True
            Next
        End With
        With DataGrid2
            For i = 21 To 21
                .Columns(i).ReadOnly = False
            Next
        End With
        With DataGrid2
            For i = 22 To 22
                .Columns(i).ReadOnly = True
            Next
        End With
        With DataGrid2
            For i = 23 To 24
                .Columns(i).ReadOnly = False
            Next
        End With

        ' Columns from 25 up, the Id fields, are locked however many the query returns.
        With DataGrid2
            For i = 25 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With


    End Sub

    ''' <summary>
    ''' Prepares and shows the pending payment lines of the current distinta in DataGrid1, then
    ''' refreshes the other views through RidimensionaAnagr and RidimensionaCsv.
    ''' </summary>
    Private Sub Ridimensiona()

        ' A failing update, query or column index shows the error and jumps to the selection
        ' restore below, so RidimensionaAnagr and RidimensionaCsv are still called at the end.
        On Error GoTo ErrRidimensiona

        ' Before the read, rows whose country has USEIban = 1 get 'Inserisci IBAN' when IBAN is
        ' NULL or not greater than '0'. The string test treats '' as missing, since '' sorts
        ' before '0'. The placeholder itself sorts after '0' ('I' > '0'), so a second run leaves
        ' it unchanged.
        piattaforma.sql = " UPDATE FornitoriEmettiPagamenti SET IBAN = 'Inserisci IBAN'"
        piattaforma.sql = piattaforma.sql & vbCrLf & " Where "
        piattaforma.sql = piattaforma.sql & vbCrLf & " numerodistinta = " & piattaforma.Id_Distinta & ""
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND (IBAN IS NULL OR NOT IBAN > '0') "
        piattaforma.sql = piattaforma.sql & vbCrLf & " and (SELECT USEIban from stati where idStato =FornitoriEmettiPagamenti.idStato) = 1 "
        ' The updates run through cn, while the read below uses cs opened by Apri_Cs.
        cn.Execute(piattaforma.sql)
        ' The SWIFT placeholder covers the other countries. If the stati subquery finds no row or
        ' USEIban is NULL, both the = 1 test and NOT (= 1) are unknown, so such rows get neither
        ' placeholder.
        piattaforma.sql = " UPDATE FornitoriEmettiPagamenti SET SWIFT = 'Inserisci SWIFT'"
        piattaforma.sql = piattaforma.sql & vbCrLf & " Where "
        piattaforma.sql = piattaforma.sql & vbCrLf & " numerodistinta = " & piattaforma.Id_Distinta & ""
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND (SWIFT IS NULL OR NOT SWIFT > '0') "
        piattaforma.sql = piattaforma.sql & vbCrLf & " and NOT (SELECT USEIban from stati where idStato =FornitoriEmettiPagamenti.idStato) = 1 "
        cn.Execute(piattaforma.sql)


        ' The SELECT order fixes DataGrid1's positions: 0 NomeSocietà, 1 Iban, 2 SWIFT, 3
        ' CCorrente, 4 Banca, 5 Sportello, 6 Intestatario, 7-9 invoice number and dates, 10-13
        ' currencies and amounts, 14 Emetti, 15 Sepa, and 16 onward the Ids.
        piattaforma.sql = "SELECT     "
        piattaforma.sql = piattaforma.sql & vbCrLf & " contatti.NomeSocietà "
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.Iban"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.SWIFT"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.CCorrente"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.Banca"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.Sportello"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.Intestatario"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.NumeroFattura"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.DataFattura"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.DataScadenza"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", V.Descrizione"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.ImportoPagamento"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", V1.Descrizione"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.ImportoPagamentoVal"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.Emetti"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.Sepa"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.idautonumber"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.IdScadenziario"
        piattaforma.sql = piattaforma.sql & vbCrLf & ", FornitoriEmettiPagamenti.IdFornitore"

        piattaforma.sql = piattaforma.sql & vbCrLf & " FROM         "
        piattaforma.sql = piattaforma.sql & vbCrLf & " contatti "
        ' Because these joins are INNER, a line with no matching contact, currency or original
        ' currency is not listed.
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN"
        piattaforma.sql = piattaforma.sql & vbCrLf & " FornitoriEmettiPagamenti ON contatti.IdContatto = FornitoriEmettiPagamenti.IdFornitore"
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN"
        piattaforma.sql = piattaforma.sql & vbCrLf & " Valute V ON V.Id = FornitoriEmettiPagamenti.IdValuta"
        piattaforma.sql = piattaforma.sql & vbCrLf & " INNER JOIN"
        piattaforma.sql = piattaforma.sql & vbCrLf & " Valute V1 ON V1.Id = FornitoriEmettiPagamenti.IdValutaOR"
        piattaforma.sql = piattaforma.sql & vbCrLf & " Where "
        piattaforma.sql = piattaforma.sql & vbCrLf & " numerodistinta = " & piattaforma.Id_Distinta & ""
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND   Pagato = 0 "
        piattaforma.sql = piattaforma.sql & vbCrLf & " AND   Presentata = 0 "


        ' P_Sepa selects either SEPA or non-SEPA lines, so only one kind is listed at a time.
        If piattaforma.P_Sepa Then
            piattaforma.sql = piattaforma.sql & vbCrLf & " AND Sepa = 1 "
        Else
            piattaforma.sql = piattaforma.sql & vbCrLf & " AND Sepa = 0 "
        End If
        piattaforma.sql = piattaforma.sql & vbCrLf & " ORDER BY "
        piattaforma.sql = piattaforma.sql & vbCrLf & " contatti.NomeSocietà, "
        piattaforma.sql = piattaforma.sql & vbCrLf & " FornitoriEmettiPagamenti.NumeroFattura, "
        piattaforma.sql = piattaforma.sql & vbCrLf & " FornitoriEmettiPagamenti.DataFattura, "
        piattaforma.sql = piattaforma.sql & vbCrLf & " FornitoriEmettiPagamenti.DataScadenza"


        Apri_Cs()

        Elenco = New DataTable

        Command01 = cs.CreateCommand()

        Command01.CommandText = sql
        ' The query text is kept in StringaExportDataGrid1, apart from the DataGrid2 text, so each
        ' grid keeps its own.
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        Dim column As DataGridViewColumn
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)


        ' This grid-level and per-column setup is overridden by FormattaDatagrid1, which clears
        ' grid-level ReadOnly and then sets each column's flag explicitly.
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = False
        Next
        Call FormattaDatagrid1()


        ' Column 15 (Sepa) keeps its field name as header. It stays visible but read-only.
        DataGrid1.Columns(0).HeaderText = "Creditore/debitore"
        DataGrid1.Columns(1).HeaderText = "Iban"
        DataGrid1.Columns(3).HeaderText = "C/corrente"
        DataGrid1.Columns(2).HeaderText = "SWIFT"
        DataGrid1.Columns(4).HeaderText = "Banca Dest."
        DataGrid1.Columns(5).HeaderText = "Sportello"
        DataGrid1.Columns(6).HeaderText = "Inestatario"
        DataGrid1.Columns(7).HeaderText = "Nr.Fattura"
        DataGrid1.Columns(8).HeaderText = "Data Fatt."
        DataGrid1.Columns(9).HeaderText = "Data Scad."
        DataGrid1.Columns(10).HeaderText = "Val."
        DataGrid1.Columns(11).HeaderText = "Importo"
        DataGrid1.Columns(12).HeaderText = "Val.Or"
        DataGrid1.Columns(13).HeaderText = "Importo"
        DataGrid1.Columns(14).HeaderText = "Emetti"

        DataGrid1.Columns(0).Width = 180
        DataGrid1.Columns(1).Width = 200
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(2).Width = 150
        DataGrid1.Columns(4).Width = 150
        DataGrid1.Columns(5).Width = 150
        DataGrid1.Columns(6).Width = 200
        DataGrid1.Columns(7).Width = 120
        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 40
        DataGrid1.Columns(11).Width = 90
        DataGrid1.Columns(12).Width = 50
        DataGrid1.Columns(13).Width = 90
        DataGrid1.Columns(14).Width = 50
        DataGrid1.Columns(15).Width = 50

        With DataGrid1
            ' Hides the Id fields, whatever their number.
            For i = 16 To .Columns.Count - 1
                .Columns(i).Visible = False
            Next i
        End With

        With DataGrid1
            ' The width of 110 set here for columns 11 and 13 replaces the 90 set above, because
            ' it runs later.
            For i = 11 To 11
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(i).Width = 110
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next i
        End With
        With DataGrid1
            For i = 13 To 13
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(i).Width = 110
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
            Next i
        End With
        With DataGrid1
            ' Invoice and due dates are right-aligned like the amounts.
            For i = 8 To 9
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
        End With

' This point is reached normally, or through Resume after an error. From here errors are skipped,
' so an empty grid or a stale PosDgv1 or PosStart1 does not stop the method.
RipristinoSelezione:
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        RidimensionaAnagr()
        RidimensionaCsv()
        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub
ErrRidimensiona:
        ' Shows the error text. Resume then clears the error and continues at RipristinoSelezione.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        Resume RipristinoSelezione
    End Sub

    ''' <summary>
    ''' Expects DataGrid1 in Ridimensiona's column order. Colour and editability match. Columns 1-7
    ''' (bank details, holder and invoice number) and column 14 (the Emetti flag) are white and
    ''' editable. The company name, dates, currencies, amounts, Sepa and the Ids stay light yellow
    ''' and locked.
    ''' </summary>
    Private Sub FormattaDatagrid1()

        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End With

        With DataGrid1
            For i = 1 To 7
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With

        With DataGrid1
            For i = 14 To 14
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
        DataGrid1.ReadOnly = False
        With DataGrid1
            For i = 0 To 0
                .Columns(i).ReadOnly = True
            Next
        End With

        With DataGrid1
            For i = 1 To 7
                .Columns(i).ReadOnly = False
            Next
        End With

        With DataGrid1
            For i = 8 To 13
                .Columns(i).ReadOnly = True
            Next
        End With

        With DataGrid1
            For i = 14 To 14
                .Columns(i).ReadOnly = False
            Next
        End With

        ' From column 15 to the last one, Sepa and the Ids are locked however many the query
        ' returns.
        With DataGrid1
            For i = 15 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With

    End Sub

End Class
