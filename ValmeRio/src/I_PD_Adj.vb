' Loads the rows of the per-workstation temporary ledger table into a caller-supplied grid and
' sets that grid up for editing and viewing. RidimensionaBasePD builds a SELECT that joins the
' table to Conti and gruppicoge, runs it on the shared connection cs2 and fills a DataTable. It
' then binds the DataTable to the grid, adds auto-filter headers and applies headers, widths,
' formats and visibility. V_vellalor decides whether Badge or NrRes and Quantita are shown.
Partial Module I_PD_Adj
    Private Command02 As New SqlClient.SqlCommand()
    Private BTCommand As New SqlClient.SqlCommand()

    Public Sub RidimensionaBasePD(ByVal DataGrid2)
        On Error GoTo errore_
        sql = " SELECT "
        ' The table name is "TempLgg" joined to NomePc, so a NomePc of "PC1" reads TempLggPC1.
        ' Each later column reference uses the same prefix.
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".IDTransazione,"
        sql = sql + vbCrLf + " gruppicoge.BudgetItem As budgetitem, "
        ' Under SQL Server's default null handling, a NULL contoreport makes the whole
        ' concatenated NomeConto NULL.
        sql = sql + vbCrLf + " conti.NomeConto + ' ' + Conti.contoreport as NomeConto,"
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".Description, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".Ref_Nr, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".ImportoDepositi, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".ImportoPrelievi, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".euroDepositi, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".euroPrelievi, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".DataReport,"
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".idContatto , "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".idsedecompetenza, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".idconto, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".IdValuta, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".idprogetto, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".idProgettoRendiconto,"
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".numerofatturaacquisto,"
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".datafattura as DataFattura, "
        sql = sql + vbCrLf + " Cast((TempLgg" & NomePc & ".Definito) as Bit) as Definito, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".Idprogettoadmin, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".Badge ,"
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".NrRes, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".NrPr, "
        sql = sql + vbCrLf + " TempLgg" & NomePc & ".Quantita "
        sql = sql + " FROM "
        sql = sql + vbCrLf + " (TempLgg" & NomePc & " "
        ' Both joins are LEFT joins, so every temporary row is kept. Rows with no matching account
        ' or group get NULL NomeConto or budgetitem.
        sql = sql + vbCrLf + " LEFT JOIN Conti ON TempLgg" & NomePc & ".IDConto = Conti.IdConto)"
        sql = sql + vbCrLf + " left JOIN gruppicoge ON TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"

        Apri_Cs2()
        Dim RsP1 As New DataTable()
        Command02 = cs2.CreateCommand()
        Command02.CommandText = sql
        RsP1.Clear()
        ' Load reads the whole result into RsP1 before the command is disposed and cs2 is closed,
        ' so the grid does not depend on the connection.
        RsP1.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim DataSource2 As New BindingSource(RsP1, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = DataSource2
        If Not DataGrid2.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' This runs after DataSource is set because that is when the grid has generated
                ' its columns. Each header is wrapped so it keeps its text and gains a filter
                ' drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        ' All rows are already in RsP1, so closing cs2 here does not affect the bound grid.
        cs2.Close()

        DataGrid2.Refresh()
        FormattaDatagrid(DataGrid2)

        ' From here on errors are ignored. A missing index or column name skips only that one
        ' setting and does not reach errore_.
        On Error Resume Next

        Dim Z As Integer
        Z = DataGrid2.Columns.Count - 1
        For i = 0 To Z
        Next
        ' Indexes follow the SELECT order. Column 0 is IDTransazione, 18 is Definito (labelled
        ' "Cambio Fisso") and 20 is Badge. Any change to the SELECT shifts these indexes.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Budget Item"
        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 240
        DataGrid2.Columns(3).HeaderText = "Descrizione"
        DataGrid2.Columns(3).Width = 290
        DataGrid2.Columns(4).HeaderText = "Ref_Nr"
        DataGrid2.Columns(4).Width = 100
        DataGrid2.Columns(5).HeaderText = "DARE"
        DataGrid2.Columns(5).HeaderText = "DARE"
        DataGrid2.Columns(6).HeaderText = "AVERE"
        DataGrid2.Columns(7).HeaderText = "€ DARE"
        DataGrid2.Columns(8).HeaderText = "€ AVERE"
        DataGrid2.Columns(6).Visible = True
        DataGrid2.Columns(9).Visible = False
        DataGrid2.Columns(10).Visible = False
        DataGrid2.Columns(11).Visible = False
        DataGrid2.Columns(18).Width = 60
        DataGrid2.Columns(18).HeaderText = "Cambio Fisso"
        DataGrid2.Columns(20).Width = 60
        DataGrid2.Columns(20).HeaderText = "Badge"
        ' Columns 5 to 8 are the four amount columns. With this format, 1234.5 displays as
        ' "1,234.50", using the current culture's separators.
        For i = 5 To 8

            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid2.Columns(12).DefaultCellStyle.Alignment = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        ' With V_vellalor set, Badge is shown while NrRes and Quantita are hidden.
        If V_vellalor = True Then DataGrid2.Columns("badge").Visible = True Else DataGrid2.Columns("badge").Visible = False
        DataGrid2.Columns("NrRes").Visible = True
        If V_vellalor = True Then DataGrid2.Columns("NrRes").Visible = False
        DataGrid2.Columns("idContatto").Visible = False
        DataGrid2.Columns("idsedecompetenza").Visible = False
        DataGrid2.Columns("idconto").Visible = False
        DataGrid2.Columns("IdValuta").Visible = False
        DataGrid2.Columns("idprogetto").Visible = False
        DataGrid2.Columns("idProgettoRendiconto").Visible = False
        If V_vellalor = True Then DataGrid2.Columns("Quantita").Visible = False
        DataGrid2.Columns("Idprogettoadmin").Visible = False

        On Error Resume Next
        Exit Sub

errore_:
        ' Any error jumps here, is reported to the user and ends the load.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' cs2 is checked for Nothing because the failure may have happened before it was created
        ' or opened.
        If cs2 IsNot Nothing Then cs2.Close()
        Exit Sub

    End Sub
End Module
