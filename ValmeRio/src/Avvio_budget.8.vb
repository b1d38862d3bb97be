' Imports a budget workbook into a per-machine staging table, opens related forms, and fills two
' grids from SQL queries. Button19 rebuilds the staging table named after NomePc and lets
' ImportaBudget fill it from the chosen Excel sheet. It then numbers and trims the rows before
' handing over to the ImportaBudgetDaXls form. Command41 stores a query in the shared
' StringaExportDataGrid1, and Ridimensiona runs whatever text that field holds, so the query must
' be set before Ridimensiona is called. RidimensionaBLDupl recreates the duplicate-account views
' and shows their rows in DataGridView1, with errors mostly absorbed by On Error so failed
' statements are skipped rather than stopping the handler.
Imports System.Data.SqlClient

Partial Friend Class Avvio_budget
	Inherits System.Windows.Forms.Form

    Private Sub Button19_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button19.Click
        ' When IsNt holds for NomePc the handler returns at once, so no staging table is dropped
        ' or created.
        If IsNt(NomePc) Then Exit Sub
        ' Resume Next makes the DROP harmless when the table does not exist yet, as on the first
        ' import from this machine; it also covers the CREATE, the file dialog and ImportaBudget.
        On Error Resume Next

        ' The table name ends with NomePc, and any ] in it is doubled so the bracketed identifier
        ' stays closed: a name PC]1 gives [tempContiImportazionePC]]1].
        sql = "DROP TABLE [tempContiImportazione" & Replace(NomePc, "]", "]]") & "] "
        EseguiSqlComm(sql)


        ' Every numeric column except Quant and Price is NOT NULL with default 0, so values the
        ' import leaves out read as 0, while text columns stay nullable; the table gets no key
        ' here.
        sql = "CREATE TABLE [tempContiImportazione" & Replace(NomePc, "]", "]]") & "] ("
        sql = sql & vbCrLf & " [IdConto] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [IDTipoConto] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [IDTitolo] int NOT NULL Default 0,"
        sql = sql & vbCrLf & " [IdProgetto] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [IdGruppoCoge] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [IdChiave] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [Number] nvarchar (20) NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [IdSede] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [IdMastro] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [idGruppi] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [idgruppocogeold] INT NOT NULL Default 0,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Tasso] decimal (18,6) NOT NULL Default 0,"
        sql = sql & vbCrLf & " [Titolo] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [Dettaglio] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [BItem] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [PdC] nvarchar (20) NULL,"
        sql = sql & vbCrLf & " [UnMisura] nvarchar (20) NULL, "
        sql = sql & vbCrLf & " [Quant] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [Price] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & " [IsoValuta] nvarchar (5) NULL,"
        sql = sql & vbCrLf & " [BudgetProposal] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [BudgetApproved] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Revision1] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Revision2] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Revision3] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Revision4] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Revision5] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget1] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget2] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget3] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget4] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget5] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget6] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget7] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget8] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget9] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget10] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget11] Decimal (18,2) NOT NULL  Default 0,"
        sql = sql & vbCrLf & " [Budget12] Decimal (18,2) NOT NULL  Default 0"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        Dim TabellaDaImportare As String = ""
        Dim TipoDatabase As String = "Excel"

        ' ApriFileExcel takes the dialog and fills TabellaDaImportare; when it returns False the
        ' handler exits, leaving the freshly created empty staging table in place.
        If ApriFileExcel(OpenFileDialog1, TabellaDaImportare) Then
            Call ImportaBudget(TabellaDaImportare)
        Else
            Exit Sub
        End If
        Close_rrcd()

        ' From here an error shows its message in a box and Resume Next continues with the
        ' following statement, so a failed ALTER still lets the delete and the form switch run.
        On Error GoTo L0
        ' Adding the identity column after the load makes SQL Server number the rows already
        ' inserted 1, 2, 3 and onward, so ImportaBudget never has to supply it.
        sql = "alter TABLE [tempContiImportazione" & Replace(NomePc, "]", "]]") & "] add"
        sql = sql & vbCrLf & " IdAutoNumber int NOT NULL identity(1,1)"
        EseguiSqlComm(sql)

        ' Rows without a Titolo are removed after numbering, so the remaining IdAutoNumber values
        ' can have gaps.
        sql = "delete from [tempContiImportazione" & Replace(NomePc, "]", "]]") & "] where titolo is null"
        EseguiSqlComm(sql)


        ' The next form is opened while this one is only hidden, not closed.
        LoadForm("ImportaBudgetDaXls", True)
        Me.Hide()
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub Command41_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command41.Click

        StringaExportDataGrid1 = "SELECT "
        StringaExportDataGrid1 &= " ID "
        StringaExportDataGrid1 &= ", TitoloBreve"
        StringaExportDataGrid1 &= ", iddatestart"
        StringaExportDataGrid1 &= ", iddateend "
        StringaExportDataGrid1 &= ", IdDateProroga"
        StringaExportDataGrid1 &= ", Cast(( Chiuso  ) as Bit) as Chiuso"
        StringaExportDataGrid1 &= ", ABP.IdAreaBil"
        StringaExportDataGrid1 &= ", AB.Descrizione   "
        StringaExportDataGrid1 &= " From "
        StringaExportDataGrid1 &= " progetti "
        StringaExportDataGrid1 &= " left join AreaBilProgetti ABP on ABP.idprogetto=progetti.id "
        StringaExportDataGrid1 &= " Left Join AreeBilanci AB on AB.IdAreaBil = ABP.IdAreaBil"
        StringaExportDataGrid1 &= " GROUP BY "
        StringaExportDataGrid1 &= " ID "
        StringaExportDataGrid1 &= ", TitoloBreve"
        StringaExportDataGrid1 &= ", iddatestart"
        StringaExportDataGrid1 &= ", iddateend "
        StringaExportDataGrid1 &= ", IdDateProroga"
        StringaExportDataGrid1 &= ",  Chiuso "
        StringaExportDataGrid1 &= ", ABP.IdAreaBil"
        StringaExportDataGrid1 &= ", AB.Descrizione   "
        StringaExportDataGrid1 &= " ORDER BY TitoloBreve"

        ' The query unions two sets of open projects (Chiuso 0 or NULL): those with no balance
        ' area linked, meaning no AreaBilProgetti row or IdAreaBil 0, and those whose
        ' IdDateProroga has no datereport row for the same project. UNION drops duplicates, so a
        ' project in both sets appears once, and the final ORDER BY sorts the combined result by
        ' IdDateProroga then TitoloBreve.
        StringaExportDataGrid1 = "SELECT "
        StringaExportDataGrid1 &= " ID "
        StringaExportDataGrid1 &= ", TitoloBreve"
        StringaExportDataGrid1 &= ", iddatestart"
        StringaExportDataGrid1 &= ", iddateend "
        StringaExportDataGrid1 &= ", IdDateProroga"
        ' Casting Chiuso to Bit makes the column load as Boolean, which the DataGridView shows as
        ' a check box.
        StringaExportDataGrid1 &= ", Cast(( Chiuso  ) as Bit) as Chiuso"
        StringaExportDataGrid1 &= ", ABP.IdAreaBil"
        StringaExportDataGrid1 &= ", AB.Descrizione   "
        StringaExportDataGrid1 &= " FROM progetti "
        StringaExportDataGrid1 &= " left join AreaBilProgetti ABP on ABP.idprogetto=progetti.id "
        StringaExportDataGrid1 &= " Left Join AreeBilanci AB on AB.IdAreaBil = ABP.IdAreaBil"
        StringaExportDataGrid1 &= " where      ((ABP.IdAreaBil IS NULL) or  (ABP.IdAreaBil =0))"
        StringaExportDataGrid1 &= " AND (Chiuso =0 or Chiuso IS NULL)"
        StringaExportDataGrid1 &= " GROUP BY "
        StringaExportDataGrid1 &= " ID "
        StringaExportDataGrid1 &= ", TitoloBreve"
        StringaExportDataGrid1 &= ", iddatestart"
        StringaExportDataGrid1 &= ", iddateend "
        StringaExportDataGrid1 &= ", IdDateProroga"
        StringaExportDataGrid1 &= ",  Chiuso "
        StringaExportDataGrid1 &= ", ABP.IdAreaBil"
        StringaExportDataGrid1 &= ", AB.Descrizione   "


        StringaExportDataGrid1 &= " UNION SELECT "
        StringaExportDataGrid1 &= " ID "
        StringaExportDataGrid1 &= ", TitoloBreve"
        StringaExportDataGrid1 &= ", iddatestart"
        StringaExportDataGrid1 &= ", iddateend "
        StringaExportDataGrid1 &= ", IdDateProroga"
        StringaExportDataGrid1 &= ", Cast(( Chiuso  ) as Bit) as Chiuso"
        StringaExportDataGrid1 &= ", ABP.IdAreaBil"
        StringaExportDataGrid1 &= ", AB.Descrizione   "
        StringaExportDataGrid1 &= " FROM progetti "
        StringaExportDataGrid1 &= " left join AreaBilProgetti ABP on ABP.idprogetto=progetti.id "
        StringaExportDataGrid1 &= " Left Join AreeBilanci AB on AB.IdAreaBil = ABP.IdAreaBil"
        StringaExportDataGrid1 &= " where  not exists    (SELECT IdData FROM datereport where id =progetti.id and iddata= progetti.IdDateProroga )"
        StringaExportDataGrid1 &= " AND (Chiuso =0 or Chiuso IS NULL)"
        StringaExportDataGrid1 &= " GROUP BY "
        StringaExportDataGrid1 &= " ID "
        StringaExportDataGrid1 &= ", TitoloBreve"
        StringaExportDataGrid1 &= ", iddatestart"
        StringaExportDataGrid1 &= ", iddateend "
        StringaExportDataGrid1 &= ", IdDateProroga"
        StringaExportDataGrid1 &= ",  Chiuso "
        StringaExportDataGrid1 &= ", ABP.IdAreaBil"
        StringaExportDataGrid1 &= ", AB.Descrizione   "
        StringaExportDataGrid1 &= " ORDER BY IdDateProroga,TitoloBreve"
        On Error Resume Next

        ' Ridimensiona runs the text now in StringaExportDataGrid1 and binds its result to
        ' DataGrid1.
        Ridimensiona()
        Exit Sub
    End Sub
    Private Sub Command2_Click_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' Users without AB_Inserisci get the S_NonAutorizzato message and the form stays open.
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato) : Exit Sub

        ' AppStarting shows the busy pointer while LoadForm builds the target form; it is reset
        ' after this form is hidden.
        Me.Cursor = Cursors.AppStarting

        LoadForm("classificazione_coge", True)

        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click


        Me.Cursor = Cursors.AppStarting

        ' These shared values are assigned before LoadForm, so they are already in place when the
        ' project form is created.
        Id_Progetto = 0

        Ripeti = True

        LoadForm("project", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Loads the result of StringaExportDataGrid1 through cs into a DataTable, binds it to
    ''' DataGrid1 via a BindingSource, gives each column a filter header and font, sets sizes, then
    ''' restores the remembered scroll and selection.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        Apri_Cs()
        Dim TabellaLocale As New DataTable
        ' Errors from here go to L0, which writes the query text with SalvaInTxtComando and
        ' resumes, so a bad query leaves the grid without new data instead of raising.
        On Error GoTo L0
        Command = cs.CreateCommand()
        Command.CommandText = StringaExportDataGrid1
        StringaExportDataGrid1 = Command.CommandText

        TabellaLocale.Clear()
        ' Load reads the whole reader at once; the command is disposed right after, and Cs_close
        ' later closes the connection.
        TabellaLocale.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim dgs As New BindingSource
        dgs.DataSource = TabellaLocale
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = dgs
        Dim column As DataGridViewColumn, columnFmt As Object
        If DataGrid1.DataSource IsNot Nothing Then

            For Each column In DataGrid1.Columns
                columnFmt = column.CellType

                ' Wrapping each header cell in DataGridViewAutoFilterColumnHeaderCell gives the
                ' column a filter drop-down; this must follow binding, since the columns are
                ' generated from the DataTable.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If




        ' The grid stays writable during binding and is made read-only only once the data is
        ' shown.
        DataGrid1.RowTemplate.Height = 18
        Cs_close(cs, Command)
        DataGrid1.Refresh()
        DataGrid1.ReadOnly = True

        ' These widths follow the nine columns of the form's query in order. AB.Descrizione is the
        ' last column: index 8 there, index 7 in Command41's query, which has no city.
        DataGrid1.Columns(0).Width = 70
        DataGrid1.Columns(1).Width = 180
        DataGrid1.Columns(2).Width = 90
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 40
        DataGrid1.Columns(7).Width = 30

        ' With Command41's eight columns Count - 1 is 7, so this overrides the 30 set just above
        ' and Descrizione ends at 250; with nine columns index 7 keeps 30 and index 8 gets 250.
        DataGrid1.Columns(DataGrid1.Columns.Count - 1).Width = 250

        ' Resume Next covers an empty result, where Rows(0) does not exist, and saved positions
        ' past the last row.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' When PosDgv1 holds a value, the grid scrolls back to row PosStart1 and reselects row
        ' PosDgv1, first clearing the default selection on the top visible row and the first row.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True

        End If


        Exit Sub
L0:
        SalvaInTxtComando(StringaExportDataGrid1)
        Resume Next
    End Sub
    ''' <summary>
    ''' Recreates the AContiDuplicati view, derives a per-project view from it, then loads the
    ''' duplicate rows into DataGridView1 with fixed widths and a money format.
    ''' </summary>
    Private Sub RidimensionaBLDupl()
        On Error Resume Next
        ' Resume Next lets the DROP fail silently when the view is not there yet.
        sql = "DROP VIEW AContiDuplicati "
        cn.Execute(sql)

        ' A conti row enters the view when its ContoReport occurs more than once within the same
        ' project, its idConto occurs more than once in all of conti, or its IdTitolo occurs more
        ' than once in contiTitoli. Rows with a NULL ContoReport never pass the first test,
        ' because equality with NULL is not true and COUNT skips NULLs.
        sql = "CREATE VIEW AContiDuplicati AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & "TOP (100) PERCENT "
        sql = sql & vbCrLf & "conti.IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", conti.ContoReport"
        sql = sql & vbCrLf & ", conti.NomeConto"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        ' Budget is the sum of FirstBudget and Revisions; if either is NULL the sum is NULL.
        sql = sql & vbCrLf & ", conti.FirstBudget+conti.Revisions as Budget"
        sql = sql & vbCrLf & ", (SELECT     COUNT(ContoReport) AS Quanti"
        sql = sql & vbCrLf & "              FROM          conti AS C"
        sql = sql & vbCrLf & "              WHERE      (IdProgetto = conti.IdProgetto) AND (ContoReport = conti.ContoReport)) AS Quanti"
        sql = sql & vbCrLf & ", (SELECT     COUNT(idConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM       conti AS C"
        sql = sql & vbCrLf & "              WHERE      (idConto = conti.idConto)) AS QuantiId"
        sql = sql & vbCrLf & ", conti.IdConto"
        sql = sql & vbCrLf & ", conti.idSedeLocale"
        sql = sql & vbCrLf & ", conti.IdAutonumber"
        sql = sql & vbCrLf & "FROM conti "
        sql = sql & vbCrLf & "INNER JOIN progetti ON conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(ContoReport) AS Quanti"
        sql = sql & vbCrLf & "                         FROM         conti AS C"
        sql = sql & vbCrLf & "                         WHERE     (IdProgetto = conti.IdProgetto) And (ContoReport = conti.ContoReport)) > 1)"
        sql = sql & vbCrLf & "OR ((SELECT     COUNT(idConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM       conti AS C"
        sql = sql & vbCrLf & "              WHERE      (idConto = conti.idConto)) >1)"
        sql = sql & vbCrLf & " OR (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = conti.IdTitolo) > 1"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        ' Lists each project having at least one row in AContiDuplicati once, through the GROUP BY
        ' on IdProgetto and TitoloBreve.
        sql = "CREATE VIEW AProgettiContiDuplicati AS ("
        sql = sql & vbCrLf & "SELECT     IdProgetto,TitoloBreve"
        sql = sql & vbCrLf & "FROM         AContiDuplicati"
        sql = sql & vbCrLf & "GROUP BY     IdProgetto,TitoloBreve"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        ' The grid gets six columns in this order, which the width settings below rely on: index 2
        ' is NomeConto and index 5 is Budget.
        StringaExportDataGrid2 = "SELECT     "
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & " TitoloBreve"
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & ", ContoReport"
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & ", NomeConto"
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & ", Inizio"
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & ", Fine"
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & ", Budget"
        StringaExportDataGrid2 = StringaExportDataGrid2 & vbCrLf & " From AContiDuplicati "
        StringaExportDataGrid2 = StringaExportDataGrid2 & " ORDER BY TitoloBreve, ContoReport"


        Apri_Cs()
        Dim TabellaLocale As New DataTable
        ' L0 here only resumes, so a failing query leaves the grid without new data and without
        ' any message or log.
        On Error GoTo L0
        Command = cs.CreateCommand()
        Command.CommandText = StringaExportDataGrid2

        TabellaLocale.Clear()
        TabellaLocale.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridView1.InitializeLifetimeService()
        Dim dgs As New BindingSource
        dgs.DataSource = TabellaLocale
        DataGridView1.ReadOnly = False
        DataGridView1.DataSource = dgs
        Dim column As DataGridViewColumn
        If DataGridView1.DataSource IsNot Nothing Then

            For Each column In DataGridView1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)


            Next

        End If
        ' Columns are first sized to their content; the fixed widths set afterwards then override
        ' columns 2 and 5.
        DataGridView1.AutoResizeColumns()
        DataGridView1.AutoResizeRows()
        Cs_close(cs, Command)
        DataGridView1.Refresh()
        DataGridView1.Columns(2).Width = 250

        ' The loop covers only index 5, Budget: the format #,##0.00 shows 1234.5 as 1,234.50 in an
        ' en-US culture, right-aligned.
        For i = 5 To 5
            DataGridView1.Columns(i).Width = 95
            DataGridView1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridView1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next


        Exit Sub
L0:
        Resume Next
    End Sub
End Class
