' Fills the form's two read-only grids from temporary tables whose names end in NomePc, joining
' accounts, projects and budget groups for display. Ridimensiona first writes QuotaPR into the
' TempLggMR table, giving each row's movement as a positive percentage of its original amount, and
' then shows those rows in DataGrid1. RidimensionaDett shows the TempLgg rows, sorted, in
' DataGrid2 without a share column. In both methods C_Valuta = 1001 picks the euro amount columns
' and any other value picks the Importo columns. Both build their SQL in Stringa_sql, share
' Command01, open cs through Apri_Cs, close it with Cs_close, and restore the grid position from
' PosDgv1 and PosStart1.
Imports System.Data.SqlClient

Partial Friend Class M_RipartisciCorMR
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by both loaders; each one reassigns it from cs.CreateCommand and disposes it after
    ''' the reader has been loaded.
    ''' </summary>
    Dim Command01 As SqlCommand
    ''' <summary>
    ''' Keeps the query text behind DataGrid1's current content; it is set each time Ridimensiona
    ''' loads the grid.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Holds the SELECT built by whichever loader ran last, and is overwritten on every call.
    ''' </summary>
    Dim Stringa_sql As String
    ''' <summary>
    ''' Keeps the query text behind DataGrid2's current content; it is set each time
    ''' RidimensionaDett loads the grid.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    ''' <summary>
    ''' Recomputes QuotaPR in the TempLggMR table, then loads that table with its joined names into
    ''' DataGrid1, formats the columns by position and restores the saved scroll and selection.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Every failing statement is skipped and execution continues, including SQL errors from
        ' cn.Execute, so a failed update leaves the earlier QuotaPR values in place and the grid
        ' still loads.
        On Error Resume Next
        Dim Cliente As DataTable
        Dim bsCliente As BindingSource

        ' 1001 selects the euro columns; the other branch runs the same formula on the Importo
        ' columns.
        If C_Valuta = 1001 Then
            sql = "UPDATE TempLggMR" & NomePc
            ' Share of the original amount as a percentage, rounded to 10 places. Example:
            ' deposits 0, withdrawals 250, origin 1000 gives (0-250)/1000*100 = -25, which the
            ' next update turns into 25. A zero origin gives a null share for that row only, and
            ' the other rows are still updated.
            sql = sql & vbCrLf & " SET  QuotaPR = Round((EuroDepositi-EuroPrelievi)/NULLIF(EuroOrigine,0)*100,10) "
            cn.Execute(sql)
        Else
            sql = "UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET  QuotaPR = Round((importoDepositi-ImportoPrelievi)/NULLIF(ImportoOrigine,0)*100,10) "
            cn.Execute(sql)
        End If
        sql = "UPDATE TempLggMR" & NomePc
        ' Makes every computed share non-negative. A null share from a zero origin fails the
        ' comparison and stays null.
        sql = sql & vbCrLf & " SET  QuotaPR = QuotaPR*-1 WHERE QuotaPR < 0 "
        cn.Execute(sql)

        ' The label and the amount columns follow the same C_Valuta test used for the update, so
        ' the grid shows the same columns the share was computed from.
        If C_Valuta = 1001 Then
            Label21.Text = "Ripartizione spese tra i progetti  -  €"
            ' Column order matters, because the formatting below indexes columns by number: 0
            ' IDTransazione, 1 budgetitem, 2 NomeConto, 3 numerotransazione, 4 idsede, 5
            ' Description, 6 Ref_Nr, 7-8 amounts, 9 QuotaPR, 10-11 dates, 12-13 project titles,
            ' 14-15 storno fields. Inserting a field shifts every index after it.
            Stringa_sql = "SELECT TempLggMR" & NomePc & ".IDTransazione,  "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem  +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".euroDepositi, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".euroPrelievi, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".QuotaPR, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".DataReport,"
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & ", PR.titolobreve"
            Stringa_sql = Stringa_sql & ", Progetti.titolobreve"
            Stringa_sql = Stringa_sql & ", TempLggMR" & NomePc & ".numerotransazionestorno "
            Stringa_sql = Stringa_sql & ", TempLggMR" & NomePc & ".idsedestorno "
            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc
            ' LEFT JOINs keep rows that have no account, project or group, and show nulls there.
            ' Progetti is joined twice: PR through IdProgettoRendiconto (headed "Prog.
            ' Competenza") and Progetti through the account's IdProgetto (headed "Prog.
            ' Movimentato"). This query has no ORDER BY, so the row order is left to the database.
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLggMR" & NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti PR ON PR.id = TempLggMR" & NomePc & ".IdProgettoRendiconto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON TempLggMR" & NomePc & ".idGruppo = gruppicoge.IDGruppo"
        Else
            Label21.Text = "Ripartizione spese tra i progetti  - Valute diverse da €"
            Stringa_sql = "SELECT "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".IDTransazione, "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".ImportoDepositi, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".ImportoPrelievi, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".QuotaPR, "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".DataReport,"
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & ", PR.titolobreve"
            Stringa_sql = Stringa_sql & ", Progetti.titolobreve"
            Stringa_sql = Stringa_sql & ", TempLggMR" & NomePc & ".numerotransazionestorno "
            Stringa_sql = Stringa_sql & ", TempLggMR" & NomePc & ".idsedestorno "
            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " TempLggMR" & NomePc
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLggMR" & NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti PR ON PR.id = TempLggMR" & NomePc & ".IdProgettoRendiconto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON TempLggMR" & NomePc & ".idGruppo = gruppicoge.IDGruppo"

        End If
        SalvaInTxtComando(Stringa_sql)

        ' cs has to be opened here before cs.CreateCommand is called below; Cs_close releases it
        ' after the grid is bound.
        Apri_Cs()
        ' creo una datatable
        Cliente = New DataTable
        Command01 = cs.CreateCommand()
        Command01.CommandText = Stringa_sql
        StringaExportDataGrid1 = Command01.CommandText
        ' svuoto la tabella
        Cliente.Clear()
        'carico la tabella leggendo dal database
        Cliente.Load(Command01.ExecuteReader)
        ' Load has already read the whole result, so the command can be disposed before binding.
        Command01.Dispose()
        'inizializzazione del binding source
        DataGrid1.InitializeLifetimeService()
        ' The grid builds its columns from the DataTable through this BindingSource, which is why
        ' the header cells and column formats can only be set after DataSource is assigned.
        bsCliente = New BindingSource(Cliente, Nothing)
        ' imposto la proprieta  solo lettura a falso
        DataGrid1.ReadOnly = False
        'ora posso usare il binding source per collegare i dati
        'alla DatagridView (DataGrid1)
        DataGrid1.DataSource = bsCliente
        If DataGrid1.DataSource Is Nothing = False Then
            ' Each generated column gets an auto-filter header cell wrapping its original header,
            ' and a fixed 10.2-pixel font.
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Sub-class the column's default header cell with an
                ' auto-filter header cell that has a drop-down button.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        ' The grid is writable only while it is being bound, then read-only again; each column is
        ' also locked below.
        DataGrid1.ReadOnly = True

        'START Formattazione DataGrid
        On Error Resume Next
        ' The column indexes below assume the 16-column layout of the SELECT. If a column is
        ' missing, its assignment fails and is skipped under On Error Resume Next.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Conto"
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).HeaderText = "Budget Item"
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).HeaderText = "Nr.Reg."
        DataGrid1.Columns(3).Width = 80
        DataGrid1.Columns(4).HeaderText = "Ref_Nr"
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 300
        DataGrid1.Columns(6).Width = 60
        DataGrid1.Columns(7).HeaderText = "DARE"
        DataGrid1.Columns(8).HeaderText = "AVERE"
        DataGrid1.Columns(10).Width = 80
        DataGrid1.Columns(11).Width = 80
        DataGrid1.Columns(12).Width = 100
        DataGrid1.Columns(13).Width = 100
        DataGrid1.Columns(12).HeaderText = "Prog. Competenza"
        DataGrid1.Columns(13).HeaderText = "Prog. Movimentato"
        ' Columns 7 and 8 are the deposit and withdrawal amounts, shown right-aligned with two
        ' decimals.
        For i = 7 To 8
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' QuotaPR is stored rounded to 10 places but shown with four, for example 33.3333333333
        ' displays as 33.3333.
        For i = 9 To 9
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' Hides the last two columns, the storno fields. With 16 columns these are indexes 14 and
        ' 15.
        For i = DataGrid1.Columns.Count - 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i
        'END Formattazione DataGrid

        'START Formattazione DataGrid
        On Error Resume Next
        ' When the result is empty, Rows(0) fails and the error is skipped, so the position
        ' restore below also does nothing useful.
        DataGrid1.Rows(0).Selected = False
        ' When IsNothing.IsNt(PosDgv1) returns False, the grid scrolls to PosStart1 and the
        ' default selections on the first displayed row and row 0 are cleared, so the highlighted
        ' row is PosDgv1.
        If IsNothing.IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        'END Formattazione DataGrid

        TraduciFormDataGrid_m_RipartisciCorMR()
    End Sub
    ''' <summary>
    ''' Loads the TempLgg table, not TempLggMR, into DataGrid2 with the same joins, sorted and
    ''' without a share column. It does not update the table first.
    ''' </summary>
    Private Sub RidimensionaDett()
        On Error Resume Next
        If C_Valuta = 1001 Then
            ' Without QuotaPR, every column after the amounts sits one position earlier than in
            ' Ridimensiona: 9-10 dates, 11-12 project titles, 13-14 storno fields. The formatting
            ' below uses these shifted indexes.
            Stringa_sql = "SELECT TempLgg" & NomePc & ".IDTransazione,  "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem  +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".euroDepositi, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".euroPrelievi, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".DataReport,"
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & ", PR.titolobreve"
            Stringa_sql = Stringa_sql & ", Progetti.titolobreve"
            Stringa_sql = Stringa_sql & ", TempLgg" & NomePc & ".numerotransazionestorno "
            Stringa_sql = Stringa_sql & ", TempLgg" & NomePc & ".idsedestorno "
            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " templgg" & NomePc
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLgg" & NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti PR ON PR.id = TempLgg" & NomePc & ".IdProgettoRendiconto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"
            ' Rows are sorted by registration number, then idsede, then description, so entries of
            ' the same transaction appear together.
            Stringa_sql = Stringa_sql & " ORDER BY TempLgg" & NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Description "
        Else
            Stringa_sql = "SELECT "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".IDTransazione, "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".ImportoDepositi, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".ImportoPrelievi, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".DataReport,"
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & ", PR.titolobreve"
            Stringa_sql = Stringa_sql & ", Progetti.titolobreve"
            Stringa_sql = Stringa_sql & ", TempLgg" & NomePc & ".numerotransazionestorno "
            Stringa_sql = Stringa_sql & ", TempLgg" & NomePc & ".idsedestorno "
            Stringa_sql = Stringa_sql & " FROM "
            Stringa_sql = Stringa_sql & " templgg" & NomePc
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON TempLgg" & NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti PR ON PR.id = TempLgg" & NomePc & ".IdProgettoRendiconto"
            Stringa_sql = Stringa_sql & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"
            Stringa_sql = Stringa_sql & " ORDER BY TempLgg" & NomePc & ".numerotransazione, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".idsede, "
            Stringa_sql = Stringa_sql & " TempLgg" & NomePc & ".Description "

        End If
        ' As in Ridimensiona, cs is opened before the command is created and closed by Cs_close
        ' after binding.
        Apri_Cs()
        Dim Cliente As New DataTable
        Dim bsCliente As BindingSource
        ' creo una datatable

        Command01 = cs.CreateCommand()
        Command01.CommandText = Stringa_sql
        ' The query text is kept in StringaExportDataGrid2, so DataGrid1's stored query is left
        ' untouched.
        StringaExportDataGrid2 = Command01.CommandText
        ' svuoto la tabella
        Cliente.Clear()
        'carico la tabella leggendo dal database
        Cliente.Load(Command01.ExecuteReader)
        Command01.Dispose()
        'inizializzazione del binding source
        DataGrid2.InitializeLifetimeService()
        bsCliente = New BindingSource(Cliente, Nothing)
        ' imposto la proprieta  solo lettura a falso
        DataGrid2.ReadOnly = False
        'ora posso usare il binding source per collegare i dati
        'alla DatagridView (DataGrid2)
        DataGrid2.DataSource = bsCliente
        If DataGrid2.DataSource Is Nothing = False Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Sub-class the column's default header cell with an
                ' auto-filter header cell that has a drop-down button.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid2.ReadOnly = True

        'START Formattazione DataGrid
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i
        ' Unlike DataGrid1, column 2 stays visible here at width 250, and the description column
        ' is narrower at 200.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Conto"
        DataGrid2.Columns(1).Visible = False
        DataGrid2.Columns(2).HeaderText = "Budget Item"
        DataGrid2.Columns(2).Width = 250
        DataGrid2.Columns(3).HeaderText = "Nr.Reg."
        DataGrid2.Columns(3).Width = 80
        DataGrid2.Columns(4).HeaderText = "Ref_Nr"
        DataGrid2.Columns(4).Visible = False
        DataGrid2.Columns(5).Width = 200
        DataGrid2.Columns(6).Width = 60
        DataGrid2.Columns(7).HeaderText = "DARE"
        DataGrid2.Columns(8).HeaderText = "AVERE"
        DataGrid2.Columns(9).Width = 80
        DataGrid2.Columns(10).Width = 80
        DataGrid2.Columns(11).Width = 100
        DataGrid2.Columns(12).Width = 100
        DataGrid2.Columns(11).HeaderText = "Prog. Competenza"
        DataGrid2.Columns(12).HeaderText = "Prog. Movimentato"

        ' Both amount columns are formatted with two decimals, as in DataGrid1, but at width 75.
        For i = 7 To 8
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 75
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' Hides the two storno fields, which are indexes 13 and 14 in this 15-column result.
        For i = DataGrid2.Columns.Count - 2 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next i
        'END Formattazione DataGrid

        'START Formattazione DataGrid
        On Error Resume Next
        DataGrid2.Rows(0).Selected = False
        ' The position is restored from the same PosDgv1 and PosStart1 values that Ridimensiona
        ' uses for DataGrid1.
        If IsNothing.IsNt(PosDgv1) = False Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv1).Selected = True
        End If
        'END Formattazione DataGrid

        TraduciFormDataGrid_m_RipartisciCor()
    End Sub
    ''' <summary>
    ''' Clears the entry state through Azzera, resets N_riga and C_Conto to 0 and moves focus to
    ''' DcProgetto, ready for a new entry.
    ''' </summary>
    Private Sub Prepara_inserimento()
        Azzera()
        N_riga = 0
        C_Conto = 0
        DcProgetto.Focus()
    End Sub
End Class
