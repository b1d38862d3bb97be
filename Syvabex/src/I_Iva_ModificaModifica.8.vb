' Loads the rows of the temporary table named by NomeTemp into DataGrid2, joined to account names
' and budget groups, and lays out its columns. Ridimensiona builds and runs the query on the
' shared connection cs and binds the result through a BindingSource. It then calls
' FormattaDatagrid to colour and lock columns, and sets widths, headers and formats by position.
' Both routines address columns by their position in the SELECT list, so the query order and the
' indices here must change together.
Imports System.Windows.Forms

Imports System.Data.SqlClient


Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form

    Private Sub Ridimensiona()
        ' Any failing step, such as a column index past the end of the grid, is skipped and the
        ' next line runs.
        On Error Resume Next

        ' The twenty selected fields fix the grid indices 0 to 19 used below; for example, TraIva
        ' is index 6 and tassoCambio is index 9.
        Stringa_sql = "SELECT  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp & " .IDTransazione"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".SezIva"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".TipoIva"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".NumeroFattura"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".NumeroFatturaAcquisto"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".DataFattura"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".TraIva"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Aliquota"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".QuotaDeduzione"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".tassoCambio"
        ' In SQL Server, a NULL part or a missing gruppicoge row makes the whole concatenation
        ' NULL, so the cell shows empty.
        Stringa_sql = Stringa_sql & vbCrLf & " , gruppicoge.BudgetItem + ' ' +  gruppicoge.Dettagli as budgetitem"
        Stringa_sql = Stringa_sql & vbCrLf & " , conti.NomeConto  "
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Description"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".Ref_Nr"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".ImportoDepositi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".ImportoPrelievi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".EuroDepositi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".EuroPrelievi"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".NrPr"
        Stringa_sql = Stringa_sql & vbCrLf & " , " & NomeTemp & ".DataReport"


        Stringa_sql = Stringa_sql & " FROM  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp
        ' Left joins keep every row of the temporary table even when no account or group matches.
        Stringa_sql = Stringa_sql & vbCrLf & " LEFT JOIN Conti ON  " & NomeTemp & ".IDConto = Conti.IdConto"
        Stringa_sql = Stringa_sql & vbCrLf & " left JOIN gruppicoge ON  " & NomeTemp & ".idGruppo = gruppicoge.IDGruppo "
        Stringa_sql = Stringa_sql & vbCrLf & " order by  "
        Stringa_sql = Stringa_sql & vbCrLf & NomeTemp & ".traiva"
        Stringa_sql = Stringa_sql & vbCrLf & ", " & NomeTemp & ".aliquota"


        ' Apri_Cs is called before cs.CreateCommand, and Cs_close later receives both cs and
        ' Command01.
        Apri_Cs()
        Elenco = New DataTable

        Command01 = cs.CreateCommand
        Command01.CommandText = Stringa_sql
        StringaExportDataGrid2 = Command01.CommandText
        Elenco.Clear()
        ' Load reads the whole reader into Elenco, so the data remains in the table after the
        ' command is disposed.
        Elenco.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim Vista_Detail1 As New BindingSource(Elenco, Nothing)

        DataGrid2.ReadOnly = False
        ' Setting the DataSource generates the grid columns from Elenco, which is why every
        ' index-based setting comes after this line.
        DataGrid2.DataSource = Vista_Detail1

        If DataGrid2.DataSource Is Nothing = False Then
            For Each ColonnaTabella As DataGridViewColumn In DataGrid2.Columns
                ColonnaTabella.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If


        DataGrid2.AutoResizeColumns()
        DataGrid2.AutoResizeRows()
        Cs_close(cs, Command01)


        ' FormattaDatagrid runs after binding because the columns it indexes exist only once the
        ' DataSource is set.
        FormattaDatagrid()


        Select Case Id_LinguaClient
            Case "EN"
                DataGrid2.Text = "Detailles"

            Case Else
                DataGrid2.Text = "Dettaglio registrazione"

        End Select


        ' Columns 0 to 6, 10, 13 and 19 end up hidden. Column 18 (NrPr) keeps its generated width
        ' and header.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Visible = False
        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(1).HeaderText = "Sez Iva"
        DataGrid2.Columns(2).Visible = False
        DataGrid2.Columns(2).Width = 70
        DataGrid2.Columns(2).HeaderText = "Tipo Iva"
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(3).Visible = False
        DataGrid2.Columns(3).HeaderText = "Prog. Fatt."
        DataGrid2.Columns(4).Visible = False
        DataGrid2.Columns(4).Width = 70
        DataGrid2.Columns(4).HeaderText = "Num. Fatt."
        DataGrid2.Columns(5).Visible = False
        DataGrid2.Columns(5).Width = 90
        DataGrid2.Columns(5).HeaderText = "Data Fatt."

        DataGrid2.Columns(6).Visible = False
        DataGrid2.Columns(7).Width = 70
        DataGrid2.Columns(7).HeaderText = "Aliq. /Art."
        DataGrid2.Columns(8).Width = 70
        DataGrid2.Columns(8).HeaderText = "Quota Detr."
        DataGrid2.Columns(9).Width = 60
        DataGrid2.Columns(9).HeaderText = "Tasso Cambio"
        DataGrid2.Columns(10).Width = 200
        DataGrid2.Columns(10).HeaderText = "Budget Item"
        DataGrid2.Columns(10).Visible = False
        DataGrid2.Columns(11).Width = 200
        DataGrid2.Columns(11).HeaderText = "Conto "
        DataGrid2.Columns(12).Width = 200
        DataGrid2.Columns(12).HeaderText = "Descrizione"
        DataGrid2.Columns(13).Visible = False
        DataGrid2.Columns(14).Width = 85
        DataGrid2.Columns(14).HeaderText = "Dare Valuta"
        DataGrid2.Columns(15).Width = 85
        DataGrid2.Columns(15).HeaderText = "Avere Valuta"
        DataGrid2.Columns(16).Width = 85
        DataGrid2.Columns(16).HeaderText = "Dare    €"
        DataGrid2.Columns(17).Width = 85
        DataGrid2.Columns(17).HeaderText = "Avere   €"
        DataGrid2.Columns(19).Visible = False
        ' With #,##0.00, a value of 1234.5 shows as 1,234.50 using the current culture's
        ' separators. The exchange rate in column 9 gets four decimals, so 1.2 shows as 1.2000.
        DataGrid2.Columns(14).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(15).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(16).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(17).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(8).DefaultCellStyle.Format = "#,##0.00"
        DataGrid2.Columns(9).DefaultCellStyle.Format = "##0.0000"


        DataGrid2.Columns(14).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(15).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(16).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(17).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Called last, after the Italian headers above have been set.
        TraduciPForm1DG.TraduciFormDataGrid_I_Iva()
    End Sub

    ''' <summary>
    ''' White marks the editable columns. Every column starts light yellow, and then 9 (tassoCambio)
    ''' and 12 to 18 are turned white. These are the same columns left editable below.
    ''' </summary>
    Private Sub FormattaDatagrid()
        On Error Resume Next
        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i
            For i = 12 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 9 To 9
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With

        ' The grid as a whole stays editable, so the per-column ReadOnly flags decide which cells
        ' can change. Columns 0 to 8 and 10 to 11 are locked, and column 19 is not touched by
        ' these loops.
        DataGrid2.ReadOnly = False
        With DataGrid2
            For i = 0 To 8
                .Columns(i).ReadOnly = True
            Next i
            For i = 9 To 9
                .Columns(i).ReadOnly = False
            Next i
            For i = 10 To 11
                .Columns(i).ReadOnly = True
            Next i
            For i = 12 To 18
                .Columns(i).ReadOnly = False
            Next i
        End With
    End Sub


End Class
