' Shows the net cost booked in partitadoppia for one account (Id_conto) and one badge (P_Badge),
' optionally limited to the date range typed on M_ConciliaBadge. On load the form translates its
' labels and fills the project and branch combo boxes. CaricaValori then puts the overall total in
' TotaleBadge through ADO, and Ridimensiona fills DataGrid1 through SqlClient with one row per
' account, project and branch. Double-clicking a row, or committing a project in the combo, stores
' the project and its branch in shared variables, copies the row's cost to
' M_ConciliaBadge.TotaleOriginale and activates M_ConciliaBadgeCosti. The grid's scroll and
' selection position is saved at double-click and restored on the next reload.
Imports System.Data.SqlClient

Partial Class M_ConciliaBadgeDebiti
    Inherits System.Windows.Forms.Form
    Dim Command As New SqlCommand
    ''' <summary>
    ''' Index of the first visible grid row, saved at double-click so that Ridimensiona can scroll
    ''' back to it.
    ''' </summary>
    Dim PosStart1 As Double
    ''' <summary>
    ''' Index of the row that was double-clicked, selected again after a reload.
    ''' </summary>
    Dim PosDgv1 As Double
    Dim StringaExportDataGrid1 As String

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    Private Sub CaricaValori()

        Ridimensiona()
        ' Net cost is withdrawals minus deposits, so rows of 50/0 and 0/20 give a Costo of 30.
        sql = "SELECT      "
        sql += vbNewLine & " SUM(P.EuroPrelievi - P.EuroDepositi) AS Costo"
        sql += vbNewLine & " FROM         "
        sql += vbNewLine & " partitadoppia AS P "
        sql += vbNewLine & " WHERE     P.idconto= " & Id_conto
        ' Doubling single quotes keeps a badge such as O'Neil a valid literal, O''Neil.
        sql += vbNewLine & " and     P.badge= '" & Replace(P_Badge, "'", "''") & "'"
        ' The date filter is added only when IsNt is false for both the start and end text;
        ' otherwise every date is included.
        If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
            sql += vbNewLine & " and datatransazione between "
            sql += ModuliUniversali.StringaData(CDate(M_ConciliaBadge.DataInizio.Text))
            sql += vbNewLine & " and "
            sql += ModuliUniversali.StringaData(CDate(M_ConciliaBadge.DataFine.Text))
        End If

        Dim RSTotale As New ADODB.Recordset
        RSTotale.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The total stays at "0,00" when the query returns no row or a null sum, for example when
        ' no row matches the badge.
        TotaleBadge.Text = "0,00"
        If RSTotale.EOF = False Then
            If Not IsNt(RSTotale.Fields("Costo").Value) Then TotaleBadge.Text = FormatNumber(RSTotale.Fields("Costo").Value, 2)
        End If
        RSTotale.Close()
        RSTotale = Nothing
        Ridimensiona()

    End Sub


    Private Sub Ridimensiona()

        ' Any error up to the column formatting clears the stored query text and shows the
        ' message, leaving the grid as it was.
        On Error GoTo ErroreQuery

        sql = "SELECT      "
        sql += vbNewLine & " conti.ContoReport, "
        sql += vbNewLine & " conti.NomeConto, "
        sql += vbNewLine & " PP.Titolobreve as [Progetto],"
        sql += vbNewLine & " E.città as [Sede Comp],"
        sql += vbNewLine & " SUM(P.EuroPrelievi - P.EuroDepositi) AS Costo,"
        sql += vbNewLine & " Min(P.DataReport) As DataStart,"
        sql += vbNewLine & " Max(P.DataReport) as DataEnd, "
        sql += vbNewLine & " P.IDConto,"
        sql += vbNewLine & " P.IDsedecompetenza,"
        sql += vbNewLine & " P.IDProgettorendiconto"
        sql += vbNewLine & " FROM         "
        sql += vbNewLine & " partitadoppia AS P "
        sql += vbNewLine & " INNER JOIN conti AS c ON c.IdConto = P.IDConto"
        sql += vbNewLine & " INNER JOIN  conti ON P.IDConto = conti.IdConto"
        sql += vbNewLine & " INNER JOIN elencosedi E ON P.IdSedecompetenza = E.IdSede"
        sql += vbNewLine & " INNER JOIN progetti PP ON P.Idprogettorendiconto = PP.id"
        sql += vbNewLine & " WHERE     P.idconto= " & Id_conto
        sql += vbNewLine & " and     P.badge= '" & Replace(P_Badge, "'", "''") & "'"
        If Not IsNt(M_ConciliaBadge.DataInizio.Text) And Not IsNt(M_ConciliaBadge.DataFine.Text) Then
            sql += vbNewLine & " and datatransazione between "
            sql += ModuliUniversali.StringaData(CDate(M_ConciliaBadge.DataInizio.Text))
            sql += vbNewLine & " and "
            sql += ModuliUniversali.StringaData(CDate(M_ConciliaBadge.DataFine.Text))
        End If
        ' Grouping by account, project and branch gives one grid row per combination, with its
        ' summed cost and its first and last DataReport.
        sql += vbNewLine & " GROUP BY "
        sql += vbNewLine & " conti.ContoReport, "
        sql += vbNewLine & " conti.NomeConto, "
        sql += vbNewLine & " PP.Titolobreve,"
        sql += vbNewLine & " E.città,"
        sql += vbNewLine & " P.IDConto,"
        sql += vbNewLine & " P.IDsedecompetenza,"
        sql += vbNewLine & " P.IDProgettorendiconto"
        sql += vbNewLine & " ORDER BY "
        sql += vbNewLine & " conti.ContoReport, "
        sql += vbNewLine & " conti.NomeConto, "
        sql += vbNewLine & " PP.Titolobreve ,"
        sql += vbNewLine & " E.città "

        Apri_Cs()

        Dim dtb As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' Keeps the text of the query that filled the grid; the error handler clears it.
        StringaExportDataGrid1 = Command.CommandText
        dtb.Clear()
        dtb.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bsTest As New BindingSource(dtb, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bsTest
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' The columns exist only after DataSource is set, because they are generated from
                ' the table, so the header cells are wrapped here to give each column an
                ' auto-filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        ' Only rows created after this point use height 19.
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True

        ' From here on a formatting error, such as a missing column index, is skipped so the grid
        ' is still shown.
        On Error Resume Next

        ' Column order follows the SELECT list: 0 ContoReport, 1 NomeConto, 2 Progetto, 3 Sede
        ' Comp, 4 Costo, 5 DataStart, 6 DataEnd, 7 to 9 the ids.
        DataGrid1.Columns(0).Width = 100

        DataGrid1.Columns(1).Visible = False

        DataGrid1.Columns(2).Width = 280

        DataGrid1.Columns(3).Width = 150

        DataGrid1.Columns(4).Width = 120
        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' Costo is shown with two decimals and grouped thousands, with the current culture's
        ' separators.
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.00"

        DataGrid1.Columns(5).Width = 97

        DataGrid1.Columns(6).Width = 97

        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(8).Visible = False

        DataGrid1.Columns(9).Visible = False
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' Hides every column from index 7 onward, so the id columns stay hidden even if the query
        ' returns more of them.
        For i = 7 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' The scroll position is restored first and then the saved row is selected; if the saved
        ' index is past the new row count, the error is skipped.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True
        End If
        Exit Sub
ErroreQuery:
        StringaExportDataGrid1 = ""
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub

    Private Sub Check1_Click()
        CaricaValori()
    End Sub

    Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick

        On Error Resume Next

        ' An empty grid or a grid with no current row leaves the shared project, branch and totals
        ' unchanged.
        If DataGrid1.Rows.Count = 0 OrElse DataGrid1.CurrentRow Is Nothing Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
        ' The branch is looked up from the project through Sede_progetto, not read from the row's
        ' IDsedecompetenza column.
        C_SedeCompetenza = Sede_progetto(Id_Progetto)
        DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        ' Passes the selected row's cost, rounded to two decimals, to the calling form before the
        ' cost form is activated.
        M_ConciliaBadge.TotaleOriginale.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Costo").Value, 2)


        M_ConciliaBadgeCosti.Activate()
    End Sub

    Private Sub CaricaDcProgetti()
        'Carica Control box con i progetti
        sql = "Select id,titolobreve from progetti where chiuso=0 or chiuso is null   order by titolobreve"
        ' The list holds only open projects, where chiuso is 0 or null, ordered by short title.
        CaricaCB(DataProgetto, sql, "TitoloBreve", "id")
        On Error Resume Next

        ' Shows the name of the project already held in Id_Progetto, if there is one.
        DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

        sql = "SELECT  "
        sql += vbNewLine & " Idsede, "
        sql += vbNewLine & " città "
        sql += vbNewLine & " From elencosedi "
        sql += vbNewLine & " ORDER BY città"
        CaricaCB(DataSede, sql, "Città", "idsede")
        On Error Resume Next
        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

    End Sub

    Private Sub DataProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataProgetto.SelectionChangeCommitted
        ' Nothing is selected when the user commits without choosing an item.
        If DataProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Id_Progetto = DataProgetto.SelectedValue
        DataProgetto.Text = DataProgetto.GetItemText(DataProgetto.SelectedItem)
        C_SedeCompetenza = Sede_progetto(Id_Progetto)
        DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        ' The cost form is activated only when the grid has a current row to take the cost from.
        If DataGrid1.CurrentRow Is Nothing Then Exit Sub
        M_ConciliaBadge.TotaleOriginale.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Costo").Value, 2)

        M_ConciliaBadgeCosti.Activate()


    End Sub

    Private Sub DataProgetto_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataProgetto.KeyUp

        ' Delete without Shift clears the chosen project by setting Id_Progetto to 0.
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            Id_Progetto = 0
        End If
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query here has no "where", so the Else branch is the one taken.
            If InStr(1, sql, "where") <> 0 Then
                sql += vbNewLine & " and "
            Else
                sql += vbNewLine & " where "
            End If
            ' F8 narrows the list to open projects whose short title contains the typed text.
            sql += vbNewLine & " titolobreve like '%" & Controlla_Likestringa(DataProgetto.Text) & "%' "
            sql += vbNewLine & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DataProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next

            DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DataProgetto
                ' The current project name is selected in full, so typing replaces it.
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            ' F9 lists every project, closed ones included.
            sql = "Select id,titolobreve from progetti"
            sql += vbNewLine & "    order by titolobreve"
            CaricaCB(DataProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next

            DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DataProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    Private Sub M_ConciliaBadgeDebiti_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ' Labels are translated before the combo boxes and the grid are filled; CaricaValori
        ' already refreshes the grid, and the grid is then refreshed again.
        TraduciFormM_ConciliaBadgeDebiti()
        CaricaDcProgetti()
        CaricaValori()
        On Error Resume Next
        Ridimensiona()

    End Sub

    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub

    Private Sub TraduciFormM_ConciliaBadgeDebiti()
        ' A missing or failing label assignment is skipped so loading the form goes on.
        On Error Resume Next

        'indicizzo variabile lingua , default italiano
        Select Case Id_LinguaClient
            Case "EN"
                Label17.Text = "Total BADGE"
                Label21.Text = "Costs BADGE"
                Label3.Text = "Project"
                Label6.Text = "Branch"

            Case "ES" 'Spagnolo
                Label17.Text = "Totales BADGE"
                Label21.Text = "Gasto BADGE"
                Label3.Text = "Proyecto"
                Label6.Text = "Rama"
            Case "PO"
                'Portoghese
                Label17.Text = "Total de BADGEs"
                Label21.Text = "Custos BADGEs"
                Label3.Text = "Projeto"
                Label6.Text = "Filial"

            Case "FR"
                'Francese
                Label17.Text = "Total BADGE"
                Label21.Text = "Coûts BADGE"
                Label3.Text = "Projet"
                Label6.Text = "Branche"
            ' Any language code other than EN, ES, PO or FR gets the Italian labels.
            Case Else  'Italiano
                Label17.Text = "Totale BADGE"
                Label21.Text = "Costi BADGE"
                Label3.Text = "Progetto"
                Label6.Text = "Sede"

        End Select

    End Sub


End Class
