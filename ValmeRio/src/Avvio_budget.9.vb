' Lists projects whose account title numbers are missing, zero or duplicated, lists budgets from
' the BudgetMissing view, exports one grid to Excel and runs two maintenance actions from buttons.
' RidimensionaTilesMissing rebuilds the ATitleMissing view through cn, then reads it through cs
' into DataGridView3. RidimensionaBMissing reads and binds DataGridView2 the same way. Both rely
' on shared module state: the sql string, Command and cs, opened by Apri_Cs and released by
' Cs_close. Errors resume at the next statement, so a failing step leaves a grid partly set up
' instead of raising.
Imports ValmeRio.FunzioniXlsBudget
Imports ValmeRio.GestisciExcel
Imports ValmeRio.ModuleTraduzioni
Imports ValmeRio.ModuliUniversali
Imports ValmeRio.VariabiliComuni


Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form

    

    ''' <summary>
    ''' Recreates ATitleMissing on every call. The DROP runs under Resume Next, so when the view
    ''' does not exist yet the CREATE still runs.
    ''' </summary>
    Private Sub RidimensionaTilesMissing()

        On Error Resume Next
        sql = "DROP VIEW ATitleMissing "
        cn.Execute(sql)
        sql = "CREATE VIEW ATitleMissing AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & " conti.IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        sql = sql & vbCrLf & ", conti.Category"
        ' Doubled is 1 when more than one contiTitoli row has this row's IdTitolo; for example,
        ' IdTitolo 7 in three rows gives 1.
        sql = sql & vbCrLf & ",Cast(( CASE WHEN (SELECT COUNT(IdTitolo) AS Quanti"
        sql = sql & vbCrLf & "       FROM  contiTitoli AS C"
        sql = sql & vbCrLf & "       WHERE (IdTitolo = conti.IdTitolo) ) > 1 THEN 1 Else 0 END) as Bit) AS Doubled"
        ' Missing is 1 for an IdTitolo of zero or null.
        sql = sql & vbCrLf & ",Cast((CASE WHEN conti.IdTitolo = 0 then 1"
        sql = sql & vbCrLf & "       WHEN conti.idTitolo IS NULL Then 1"
        sql = sql & vbCrLf & "       ELSE   0 END) as Bit) AS Missing"
        sql = sql & vbCrLf & ", conti.IdTitolo"
        sql = sql & vbCrLf & "FROM  conti "
        sql = sql & vbCrLf & "      INNER JOIN progetti ON conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE ("
        sql = sql & vbCrLf & "       (SELECT COUNT(IdTitolo) AS Quanti"
        sql = sql & vbCrLf & "       FROM  contiTitoli AS C"
        sql = sql & vbCrLf & "       WHERE (IdTitolo = conti.IdTitolo) ) > 1 "
        sql = sql & vbCrLf & "       OR IdTitolo =0"
        sql = sql & vbCrLf & "       OR IdTitolo IS NULL)"
        ' Keeps only projects whose IdDateProroga falls after the balance date from
        ' F_DataBilancio, embedded as a literal by StringaData.
        sql = sql & vbCrLf & "AND progetti.IdDateProroga >" & StringaData(F_DataBilancio())
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " conti.IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", progetti.IdDateStart "
        sql = sql & vbCrLf & ", progetti.IdDateProroga"
        sql = sql & vbCrLf & ", conti.Category"
        sql = sql & vbCrLf & ", conti.IdTitolo"
        ' The second half takes the same flags from contiTitoli itself and puts BudgetItem in the
        ' Category column. UNION also drops rows repeated across both halves.
        sql = sql & vbCrLf & " UNION"
        sql = sql & vbCrLf & " SELECT        "
        sql = sql & vbCrLf & " C.IdProgetto"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , PR.IdDateStart AS Inizio"
        sql = sql & vbCrLf & " , PR.IdDateProroga AS Fine"
        sql = sql & vbCrLf & " , C.BudgetItem"
        sql = sql & vbCrLf & " , CAST((CASE WHEN (SELECT        COUNT(IdTitolo) AS Quanti"
        sql = sql & vbCrLf & "                                FROM            contiTitoli AS CC"
        sql = sql & vbCrLf & "                                WHERE        (IdTitolo = C.IdTitolo)) > 1 THEN 1 ELSE 0 END) AS Bit) AS Doubled"
        sql = sql & vbCrLf & "    , CAST((CASE WHEN C.IdTitolo = 0 THEN 1 WHEN C.idTitolo IS NULL THEN 1 ELSE 0 END) AS Bit) AS Missing, C.IdTitolo"
        sql = sql & vbCrLf & " FROM   contiTitoli as C INNER JOIN"
        sql = sql & vbCrLf & "                       progetti   PR ON C.IdProgetto = PR.ID"
        sql = sql & vbCrLf & " WHERE  ((SELECT        COUNT(IdTitolo) AS Quanti"
        sql = sql & vbCrLf & "                             FROM            ContiTitoli AS CC"
        ' AND binds tighter than OR, so each of the three branches repeats the date test: doubled
        ' and open, or open and zero, or open and null.
        sql = sql & vbCrLf & "                             WHERE        (IdTitolo = C.IdTitolo)) > 1) AND (PR.IdDateProroga > " & StringaData(F_DataBilancio()) & ") OR"
        sql = sql & vbCrLf & "                          (PR.IdDateProroga > " & StringaData(F_DataBilancio()) & ") AND (C.IdTitolo = 0) OR"
        sql = sql & vbCrLf & "                          (PR.IdDateProroga > " & StringaData(F_DataBilancio()) & ") AND (C.IdTitolo IS NULL)"
        sql = sql & vbCrLf & " GROUP BY C.IdProgetto, PR.TitoloBreve, PR.IdDateStart, PR.IdDateProroga, C.BudgetItem, C.IdTitolo"
        sql = sql & vbCrLf & ")"

        ' From here an error jumps to ExitSub_, whose Resume Next continues after the failing
        ' statement.
        On Error GoTo ExitSub_

        cn.Execute(sql)

        sql = "SELECT * FROM ATitleMissing    "
        ' Sorts doubled titles to the top, then by project and category.
        sql = sql & vbCrLf & " ORDER BY Doubled desc,TitoloBreve, Category"

        Apri_Cs()

        Dim dTable As New DataTable

        On Error GoTo ExitSub_

        Command = cs.CreateCommand
        Command.CommandText = sql

        dTable.Clear()


        dTable.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridView3.InitializeLifetimeService()

        Dim bSource As New BindingSource(dTable, Nothing)
        DataGridView3.ReadOnly = False
        DataGridView3.DataSource = bSource

        If DataGridView3.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridView3.Columns
                ' Wraps each existing header in an auto-filter header cell and sets a 10.2 pixel
                ' font for the cells.
                column.HeaderCell = _
                 New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGridView3.AutoResizeColumns()
        DataGridView3.AutoResizeRows()
        ' The DataTable already holds every row, so the connection can close while the grid stays
        ' bound.
        Cs_close(cs, Command)

        DataGridView3.Refresh()
        ' Hides IdProgetto, the first column. The loop runs once, because start and end are both
        ' Count - 1, and hides only the last column, IdTitolo.
        DataGridView3.Columns(0).Visible = False
        For i = DataGridView3.Columns.Count - 1 To DataGridView3.Columns.Count - 1

            DataGridView3.Columns(i).Visible = False
        Next i

        Exit Sub
ExitSub_:
        Resume Next
       
    End Sub

    ''' <summary>
    ''' Shows BudgetMissing titles alphabetically in DataGridView2. Unlike ATitleMissing, this view
    ''' is read but not created here.
    ''' </summary>
    Private Sub RidimensionaBMissing()
        On Error Resume Next

        sql = " SELECT     "
        sql = sql & vbCrLf & "Titolobreve"
        sql = sql & vbCrLf & " FROM  BudgetMissing"
        sql = sql & vbCrLf & " ORDER BY TitoloBreve"

        Apri_Cs()

        Dim dTable As New DataTable

        On Error GoTo ExitSub_

        Command = cs.CreateCommand
        Command.CommandText = sql

        dTable.Clear()


        dTable.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridView2.InitializeLifetimeService()

        Dim bSource As New BindingSource(dTable, Nothing)
        DataGridView2.ReadOnly = False
        DataGridView2.DataSource = bSource

        If DataGridView2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridView2.Columns
                column.HeaderCell = _
                 New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGridView2.AutoResizeColumns()
        DataGridView2.AutoResizeRows()
        Cs_close(cs, Command)
        DataGridView2.Refresh()
        ' The header text is split over two lines by vbCrLf.
        DataGridView2.Columns(0).HeaderText = "Budget Missing" & vbCrLf & "OR Wrong Number"

        Exit Sub
ExitSub_:
        Resume Next
       
    End Sub


    ''' <summary>
    ''' Refreshes DataGridView1 through RidimensionaBLDupl, opens ExpForm.xlsx from the temp folder,
    ''' pastes the grid at A1 and saves the result as BLines_Doubled.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        On Error Resume Next
        RidimensionaBLDupl()
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True

        
        FocusSheet("ExpForm")
        DataGridView1.SelectAll()
        ' Replaces whatever the clipboard held with the whole grid.
        Clipboard.SetDataObject(DataGridView1.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select
        ' -4159 is Excel's shift-left constant, so the columns after A move left into its place.
        MyXl.Selection.Delete(Shift:=-4159)

        SalvaXls("BLines_Doubled")


    End Sub

   

    Private Sub Button30_Click(sender As Object, e As EventArgs) Handles Button30.Click

        ' ProgressBar1 is hidden once the update returns.
        GestioneBilanci.Aggiorna_idAreaBilaOng()
        ProgressBar1.Visible = False


    End Sub

    ''' <summary>
    ''' Asks for a date, then builds the current accounts and budget view for that date's year.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click

        Dim Data As String
        Dim OKData As Boolean

        Dim DefaultData As Date = Today


Redim_:

        Data = InputBox(S_ScegliData, S_ScegliData, DefaultData)
        If IsNt(Data) Then Exit Sub
        Formatta_data(Data, OKData)

        ' Jumps back to the prompt until Formatta_data accepts the input. Cancelling is caught
        ' earlier by IsNt, which exits.
        If Not OKData Then GoTo Redim_

        ' DataTemp is shared state, so the chosen date stays set after this handler ends.
        DataTemp = CDate(Data)

        ' A null C_Sede is replaced by 0 before it is passed as the site argument.
        If IsDBNull(C_Sede) Then C_Sede = 0
        CreaVistaContiEBudgetCurr(Year(DataTemp), DataTemp, C_Sede)


    End Sub


End Class
