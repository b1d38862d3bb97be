' Partial form class that shows the rows of a per-computer temporary ledger table in DataGrid2 and
' lets the user edit some of them in place. Ridimensiona queries the table named TempLgg followed
' by NomePc, joined to Conti and gruppicoge. It binds the result, calls FormattaDatagrid to colour
' the columns and lock them, then renames, sizes and hides columns. Most of this is done by column
' position, so it depends on the order of the SELECT list. A single click on an editable column
' opens the editor at once. Clicking Definito writes the flag back to the table and rebuilds the
' grid. CellBeginEdit keeps the cell's value as it was before the edit in SalvaValore, and the
' grid positions in PosDgv1 and PosStart1.
Partial Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every instance of the form and set on each column's DefaultCellStyle whenever the
    ''' grid is reloaded; the size is given in pixels, not points.
    ''' </summary>
    Private Shared ReadOnly FontGriglia As New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

    ''' <summary>
    ''' Rebuilds the grid from the temp table. With On Error GoTo Vicolo plus Resume Next, a failing
    ''' statement is skipped and the rest still runs.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error GoTo Vicolo

        ' The SELECT order fixes the column indexes used below and in FormattaDatagrid: 0
        ' IDTransazione, 1 budgetitem, 2 NomeConto, 3 to 9 Description to DataReport, 10 to 15 the
        ' id fields, 16 numerofatturaacquisto, 17 DataFattura, 18 Definito, 19 Idprogettoadmin, 20
        ' Badge, 21 NrRes, 22 NrPr, 23 Quantita.
        Stringa_sql = " SELECT "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".IDTransazione,"
        Stringa_sql = Stringa_sql & vbCrLf & " gruppicoge.BudgetItem As budgetitem, "
        Stringa_sql = Stringa_sql & vbCrLf & " conti.NomeConto + ' ' + Conti.contoreport as NomeConto,"
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".Description, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".Ref_Nr, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".ImportoDepositi, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".ImportoPrelievi, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".euroDepositi, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".euroPrelievi, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".DataReport,"
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".idContatto , "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".idsedecompetenza, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".idconto, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".IdValuta, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".idprogetto, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".idProgettoRendiconto,"
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".numerofatturaacquisto,"
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".datafattura as DataFattura, "
        ' Definito is cast to Bit so the grid shows it as a check box column; ControllaCheckCell
        ' later reads that cell.
        Stringa_sql = Stringa_sql & vbCrLf & " Cast((TempLgg" & NomePc & ".Definito) as Bit) as Definito, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".Idprogettoadmin, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".Badge ,"
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".NrRes, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".NrPr, "
        Stringa_sql = Stringa_sql & vbCrLf & " TempLgg" & NomePc & ".Quantita "
        Stringa_sql &= " FROM "
        ' The table name is built from NomePc, so each computer works on its own temp table.
        Stringa_sql = Stringa_sql & vbCrLf & " (TempLgg" & NomePc & " "
        Stringa_sql = Stringa_sql & vbCrLf & " LEFT JOIN Conti ON TempLgg" & NomePc & ".IDConto = Conti.IdConto)"
        Stringa_sql = Stringa_sql & vbCrLf & " left JOIN gruppicoge ON TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"

        Apri_Cs2()

        Dim DTB As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = Stringa_sql
        StringaExportDataGrid2 = Command02.CommandText
        DTB.Clear()
        ' Load fills the DataTable from the reader; the schema, and so the column names used
        ' later, comes from the aliases above.
        DTB.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim BS As New BindingSource(DTB, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BS
        If Not DataGrid2.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header is replaced by an auto-filter header cell, wrapping the existing
                ' one, so the user can filter rows from the column headers.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                ' Applica lo stile al font
                column.DefaultCellStyle.Font = FontGriglia
            Next
        End If
        DataGrid2.RowTemplate.Height = 19

        ' The connection is closed once the data sits in the DataTable; binding and formatting
        ' below work only on the in-memory copy.
        Cs_close(cs2, Command02)

        DataGrid2.Refresh()
        FormattaDatagrid()

        ' From here on a bad index or column name is just skipped, so a change in the query's
        ' column list fails silently.
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
        Next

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
        ' Index 18 is Definito, so the "Cambio Fisso" header labels the Definito check box column.
        DataGrid2.Columns(18).Width = 60
        DataGrid2.Columns(18).HeaderText = "Cambio Fisso"
        DataGrid2.Columns(20).Width = 60
        DataGrid2.Columns(20).HeaderText = "Badge"

        ' Indexes 5 to 8 are the two currency amounts and the two euro amounts, shown
        ' right-aligned with two decimals, e.g. 1234.5 shows as 1,234.50.
        For i = 5 To 8
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid2.Columns(12).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' V_vellalor shows Badge and hides NrRes and Quantita; otherwise Badge is hidden and NrRes
        ' and Quantita stay visible.
        If V_vellalor Then
            DataGrid2.Columns("badge").Visible = True
        Else
            DataGrid2.Columns("badge").Visible = False
        End If

        DataGrid2.Columns("NrRes").Visible = True
        If V_vellalor = True Then
            DataGrid2.Columns("NrRes").Visible = False
        End If
        DataGrid2.Columns("idContatto").Visible = False
        DataGrid2.Columns("idsedecompetenza").Visible = False
        DataGrid2.Columns("idconto").Visible = False
        DataGrid2.Columns("IdValuta").Visible = False
        DataGrid2.Columns("idprogetto").Visible = False
        DataGrid2.Columns("idProgettoRendiconto").Visible = False
        If V_vellalor Then
            DataGrid2.Columns("Quantita").Visible = False
        End If

        DataGrid2.Columns("Idprogettoadmin").Visible = False

        On Error Resume Next
        TraduciPFormsCondDG_14.TraduciFormDataGrid_i_partita_doppia_ConValuta()
        Exit Sub
' Error target: Resume Next goes back to the statement after the one that failed.
Vicolo:
        Resume Next

    End Sub

    ''' <summary>
    ''' Cells tinted white are the editable ones. The tinted ranges 3 to 9, 16 to 18 and 21 to 23
    ''' match the ranges set ReadOnly = False below; the rest stay light yellow and read-only.
    ''' </summary>
    Private Sub FormattaDatagrid()
        On Error Resume Next
        With DataGrid2
            ' Everything is painted light yellow first; the loops after this repaint only the
            ' editable ranges white.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            For i = 3 To 9
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 16 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 21 To 23
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With
        DataGrid2.ReadOnly = False
        With DataGrid2
            ' Index ranges follow the SELECT order: 0 to 2 are id, budget item and account name;
            ' 10 to 15 and 19 to 20 are ids and Badge.
            For i = 0 To 2
                .Columns(i).ReadOnly = True
            Next i
        End With
        With DataGrid2
            For i = 3 To 9
                .Columns(i).ReadOnly = False
            Next i
        End With
        With DataGrid2
            For i = 10 To 15
                .Columns(i).ReadOnly = True
            Next i
        End With
        With DataGrid2
            For i = 16 To 18
                .Columns(i).ReadOnly = False
            Next i
        End With
        With DataGrid2
            For i = 19 To 20
                .Columns(i).ReadOnly = True
            Next i
        End With
        With DataGrid2
            For i = 21 To 23
                .Columns(i).ReadOnly = False
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Chooses by column name what a click does: on editable text, number and date columns the
    ''' editor opens on a single click, and on Definito the flag is saved and the grid rebuilt.
    ''' </summary>
    Private Sub DataGrid2_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        Select Case DataGrid2.Columns(e.ColumnIndex).Name

            ' This case has no statements, so a click on budgetitem falls out of the Select and
            ' does nothing.
            Case "budgetitem"
            Case "NomeConto"
                Exit Sub
            Case "idContatto "
                Exit Sub
            Case "idsedecompetenza"
                Exit Sub
            Case "idconto", "IdValuta", "idprogetto", "idProgettoRendiconto"
                Exit Sub
            Case "Idprogettoadmin", "Badge "
                Exit Sub
            Case "Description"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "Ref_Nr", "NrPr", "Quantita"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "ImportoDepositi"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "ImportoPrelievi"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "euroDepositi"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "euroPrelievi"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "DataReport"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "numerofatturaacquisto"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "DataFattura"
                DataGrid2.BeginEdit(True)
                Exit Sub
            Case "NrRes"
                DataGrid2.BeginEdit(True)
                Exit Sub

            Case "Definito"
                ' ControllaCheckCell gives back an integer for the clicked check cell; any
                ' non-zero value counts as checked and is mirrored into Check3.
                Dim Definitoo As Integer = ControllaCheckCell(DataGrid2, e.ColumnIndex)

                'controlla se il check è inserito o no
                Check3.CheckState = CheckState.Unchecked
                If Definitoo <> 0 Then
                    Check3.CheckState = CheckState.Checked
                End If
                ' The UPDATE has no WHERE clause, so the same Definito value is written to every
                ' row of the temp table; Ridimensiona then reloads the grid so it shows the stored
                ' values.
                sql = "update TempLgg" & NomePc & " set Definito= " & Definitoo
                cn.Execute(sql)

                On Error Resume Next
                Ridimensiona()
        End Select
    End Sub

    ''' <summary>
    ''' Runs before a cell enters edit mode; it records the current row and the first visible row,
    ''' which other code can use to restore the grid position.
    ''' </summary>
    Private Sub DataGrid2_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid2.CellBeginEdit
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0

        PosDgv1 = DataGrid2.CurrentRow.Index
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid2.CurrentRow.Index

        ' A row with no IDTransazione value, such as the new-row placeholder, leaves SalvaValore
        ' unchanged.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub

        Dim col As String = DataGrid2.Columns(e.ColumnIndex).Name

        On Error Resume Next
        ' Keeps the cell's value from before the edit, read by column name from the row recorded
        ' in PosDgv1.
        SalvaValore = DataGrid2.Rows(PosDgv1).Cells(col).Value
    End Sub

End Class
