' Fills the DataGridTFV grid on this form with the fixed-exchange-rate rows held in a per-machine
' temporary table, so the user can tick which projects to import. RidimensionaTab2 builds a SELECT
' whose rate-type description columns follow Id_LinguaClient, runs it over cs1 after Apri_Cs1
' opens it, binds the result through a BindingSource, and then styles the grid purely by column
' position. Headers, colours, widths and read-only flags are all addressed by index, so the SELECT
' list order and the formatting blocks must change together. Only column 1, the Sel flag labelled
' Importa, is left editable, and columns from 12 onward are hidden.
Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the grid on each call: it runs the query, rebinds, relabels and restyles, then
    ''' restores the scroll row when the saved position belongs to this grid. Errors while building
    ''' the SQL text and while formatting are skipped, and errors during the connection and query go
    ''' to lab999.
    ''' </summary>
    Private Sub RidimensionaTab2()
        On Error Resume Next
        Elenco = New DataTable

en:     sql = " SELECT "
        sql = sql & vbCrLf & " TitoloBreve"
        sql = sql & vbCrLf & " , Sel As Importa"
        ' The two description columns come from CambiWhat joined twice, CW by the project's IdWhat
        ' and TW by the temporary row's IdWhat. Any language code other than EN, ES, PO or FR,
        ' including an empty one, falls back to the IT columns.
        Select Case Id_LinguaClient
            Case "EN"
                sql = sql & vbCrLf & " , CW.EN"
                sql = sql & vbCrLf & " , TW.EN"
            Case "ES"
                sql = sql & vbCrLf & " , CW.ES"
                sql = sql & vbCrLf & " , TW.ES"
            Case "PO"
                sql = sql & vbCrLf & " , CW.PO"
                sql = sql & vbCrLf & " , TW.PO"
            Case "FR"
                sql = sql & vbCrLf & " , CW.FR"
                sql = sql & vbCrLf & " , TW.FR"
            Case Else
                sql = sql & vbCrLf & " , CW.IT"
                sql = sql & vbCrLf & " , TW.IT"
        End Select
        sql = sql & vbCrLf & " , IsoValReport"
        sql = sql & vbCrLf & " , IsoVal"
        sql = sql & vbCrLf & " , IsoValReportLoco"
        sql = sql & vbCrLf & " , ReportLoco"
        sql = sql & vbCrLf & " , IsoValReportHq"
        sql = sql & vbCrLf & " , ReportHQ"
        sql = sql & vbCrLf & " , ErrField "
        sql = sql & vbCrLf & " , ErrHQ "
        sql = sql & vbCrLf & " , IdProgetto"
        sql = sql & vbCrLf & " , TP.IDNum"
        sql = sql & vbCrLf & " , TP.IdValutaReport"
        ' The table name is TempCambiFissi with NomePc appended, so each machine reads its own
        ' table. The INNER JOIN drops rows whose IdProgetto has no project, while the LEFT JOINs
        ' keep rows with no rate-type description and leave those columns null.
        sql = sql & vbCrLf & " FROM TempCambiFissi" & NomePc & " TP"
        sql = sql & vbCrLf & " INNER Join Progetti PR on Pr.id=TP.IdProgetto"
        sql = sql & vbCrLf & " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql = sql & vbCrLf & " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        ' Sorting by project title first keeps each project's currency rows together.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " TitoloBreve"
        sql = sql & vbCrLf & " , Sel "
        sql = sql & vbCrLf & " , IsoValReport"
        sql = sql & vbCrLf & " , IsoVal"

        'avvio la connessione
        On Error GoTo lab999
        ' From here a failure in opening the connection, running the query or binding jumps to
        ' lab999.
        Apri_Cs1()

        Dim cmd3 As New SqlClient.SqlCommand
        Dim myTab As New DataTable

        cmd3 = cs1.CreateCommand
        cmd3.CommandText = sql
        myTab.Clear()
        ' Load reads the whole result set into myTab, so the reader is consumed before the command
        ' is disposed and the connection is closed below.
        myTab.Load(cmd3.ExecuteReader)
        cmd3.Dispose()

        DataGridTFV.InitializeLifetimeService()

        DataGridTFV.ReadOnly = False 'la devo rendere cliccabile per il BEGIN EDIT
        DataGridTFV.RowTemplate.ReadOnly = False
        DataGridTFV.RowTemplate.Height = 19
        DataGridTFV.RowTemplate.ReadOnly = False

        ' Because the grid is bound through a BindingSource over myTab, ticks made in column 1 are
        ' written back into myTab's rows.
        Dim m1 As New BindingSource(myTab, Nothing)
        DataGridTFV.DataSource = m1

        If DataGridTFV.DataSource IsNot Nothing Then
            For Each x As DataGridViewColumn In DataGridTFV.Columns
                Dim i As Integer
                i = x.Index
                ' At this point the headers still hold the DataTable column names, because the
                ' localized headers are set later. Columns whose name starts with Descr, Ref,
                ' Spunta or Check keep their plain header, and every other column gets the
                ' auto-filter drop-down header cell.
                If Not DataGridTFV.Columns(i).HeaderText Like "Descr*" And
                   Not DataGridTFV.Columns(i).HeaderText Like "Ref*" And
                   Not DataGridTFV.Columns(i).HeaderText Like "Spunta*" And
                   Not DataGridTFV.Columns(i).HeaderText Like "Check*" Then
                    x.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(x.HeaderCell)
                End If
            Next
        End If

        ' From here errors are ignored, so if the result has fewer columns than expected, the
        ' header, style and width assignments for missing indexes are skipped silently rather than
        ' stopping the setup.
        On Error Resume Next
        Cs_close(cs1, cmd3)

        ' Headers are set by position and must match the SELECT order: 0 is the title, 1 is Sel, 2
        ' and 3 are the CW and TW descriptions, 4 is IsoValReport and 5 is IsoVal.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFV.Columns(0).HeaderText = "Project"
                DataGridTFV.Columns(1).HeaderText = "Import"
                DataGridTFV.Columns(2).HeaderText = "Rate HQ"
                DataGridTFV.Columns(3).HeaderText = "Rate on Field"
                DataGridTFV.Columns(4).HeaderText = "Report Curr"
                DataGridTFV.Columns(5).HeaderText = "Curr"

            Case "ES"
                DataGridTFV.Columns(0).HeaderText = "Proyecto"
                DataGridTFV.Columns(1).HeaderText = "Importación"
                DataGridTFV.Columns(2).HeaderText = "Tasa en la sede"
                DataGridTFV.Columns(3).HeaderText = "Tasa en el Field"
                DataGridTFV.Columns(4).HeaderText = "Moneda Informe"
                DataGridTFV.Columns(5).HeaderText = "Moneda"

            Case "PO"
                DataGridTFV.Columns(0).HeaderText = "Projeto"
                DataGridTFV.Columns(1).HeaderText = "Importação"
                DataGridTFV.Columns(2).HeaderText = "Avalie na sede"
                DataGridTFV.Columns(3).HeaderText = "Taxa em Field"
                DataGridTFV.Columns(4).HeaderText = "Moeda do relatório"
                DataGridTFV.Columns(5).HeaderText = "Moeda"

            Case "FR"
                DataGridTFV.Columns(0).HeaderText = "Projet"
                DataGridTFV.Columns(1).HeaderText = "Importer"
                DataGridTFV.Columns(2).HeaderText = "Taux au siège"
                DataGridTFV.Columns(3).HeaderText = "Taux sur Field"
                DataGridTFV.Columns(4).HeaderText = "Devise du rapport"
                DataGridTFV.Columns(5).HeaderText = "Devise"

            Case Else
                DataGridTFV.Columns(0).HeaderText = "Progetto"
                DataGridTFV.Columns(1).HeaderText = "Importa"
                DataGridTFV.Columns(2).HeaderText = "Tipo Tasso HQ"
                DataGridTFV.Columns(3).HeaderText = "Tipo Tasso Loco"
                DataGridTFV.Columns(4).HeaderText = "Val. Report"
                DataGridTFV.Columns(5).HeaderText = "Valuta"

        End Select

        ' Columns 6 to 9 are the field and HQ report currencies, each followed by its amount
        ' column.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFV.Columns(6).HeaderText = "Iso Cur.Report Field"
                DataGridTFV.Columns(7).HeaderText = "Loco Report"
                DataGridTFV.Columns(8).HeaderText = "Iso Cur. Report Hq"
                DataGridTFV.Columns(9).HeaderText = "HQ Reports"

            Case "ES"
                DataGridTFV.Columns(6).HeaderText = "Moneda del Informe Loco"
                DataGridTFV.Columns(7).HeaderText = "Informe local"
                DataGridTFV.Columns(8).HeaderText = "Moneda del Informe Sede"
                DataGridTFV.Columns(9).HeaderText = "Reportes sede central"

            Case "PO"
                DataGridTFV.Columns(6).HeaderText = "Moeda Relatório Loco"
                DataGridTFV.Columns(7).HeaderText = "Relatório local"
                DataGridTFV.Columns(8).HeaderText = "Moeda Relatório Hq"
                DataGridTFV.Columns(9).HeaderText = "Relatório da HQ"

            Case "FR"
                DataGridTFV.Columns(6).HeaderText = "Devise rapport Loco"
                DataGridTFV.Columns(7).HeaderText = "Rapport local"
                DataGridTFV.Columns(8).HeaderText = "Devise rapport du QG"
                DataGridTFV.Columns(9).HeaderText = "Rapport du QG"

            Case Else
                DataGridTFV.Columns(6).HeaderText = "Iso Val Report Loco"
                DataGridTFV.Columns(7).HeaderText = "Report Loco"
                DataGridTFV.Columns(8).HeaderText = "Iso Val Report Hq"
                DataGridTFV.Columns(9).HeaderText = "Report HQ"
        End Select

        ' Columns 10 and 11 are ErrField and ErrHQ, and the fallback branch uses English text for
        ' these two.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFV.Columns(10).HeaderText = "Err on Field"
                DataGridTFV.Columns(11).HeaderText = "Err in HQ"
            Case "ES"
                DataGridTFV.Columns(10).HeaderText = "Err Loco"
                DataGridTFV.Columns(11).HeaderText = "Err in HQ"
            Case "PO"
                DataGridTFV.Columns(10).HeaderText = "Err Loco"
                DataGridTFV.Columns(11).HeaderText = "Err HQ"
            Case "FR"
                DataGridTFV.Columns(10).HeaderText = "Err Loco"
                DataGridTFV.Columns(11).HeaderText = "Err QG"
            Case Else
                DataGridTFV.Columns(10).HeaderText = "Err on Field"
                DataGridTFV.Columns(11).HeaderText = "Err in HQ"
        End Select

        On Error Resume Next

        ' Every column defaults to light yellow, and only column 1, the editable tick, is then
        ' repainted white so it stands out.
        With DataGridTFV
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            ' Columns 12 to 14 hold IdProgetto, TP.IDNum and TP.IdValutaReport, which stay in the
            ' bound rows but are not shown.
            For i = 12 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next

        End With

        'Definisco le colonne di sola lettura
        With DataGridTFV
            ' The grid itself stays editable while each column is locked except column 1, so the
            ' user can change only the Importa value.
            .ReadOnly = False

            For i = 0 To 0
                .Columns(i).ReadOnly = True
            Next

            For i = 1 To 1
                .Columns(i).ReadOnly = False
            Next

            For i = 2 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With

        DataGridTFV.Columns(1).Width = 150
        DataGridTFV.Columns(0).Width = 150
        DataGridTFV.Columns(1).Width = 50
        DataGridTFV.Columns(2).Width = 150
        DataGridTFV.Columns(3).Width = 150
        DataGridTFV.Columns(4).Width = 50
        DataGridTFV.Columns(5).Width = 50
        DataGridTFV.Columns(6).Width = 50
        DataGridTFV.Columns(8).Width = 50
        DataGridTFV.Columns(10).Width = 50
        DataGridTFV.Columns(11).Width = 50

        'centro le colonne
        With DataGridTFV
            ' Every column from 4 onward is centred, and the two blocks below then override
            ' columns 7 and 9.
            For i = 4 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
        End With

        ' Columns 7 and 9 hold the report amounts, so they are right-aligned with thousands
        ' separators and two decimals; for example, 12345.6 shows as 12,345.60 under an
        ' English-style culture.
        For i = 7 To 7
            DataGridTFV.Columns(i).Width = 100
            DataGridTFV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridTFV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        For i = 9 To 9
            DataGridTFV.Columns(i).Width = 100
            DataGridTFV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridTFV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        Me.Cursor = Cursors.Default
        'riposiziono la posizione dello start
        On Error Resume Next
        ' The scroll position is restored only when IsNt(PosDgv1) returns False and PosDaGrid
        ' refers to this grid. Errors here, such as a PosStart1 beyond the last row, are ignored.
        If IsNt(PosDgv1) = False And PosDaGrid Is DataGridTFV Then

            DataGridTFV.FirstDisplayedScrollingRowIndex = PosStart1
            'Metto a false la prima selezione che è sempre true anche se non si è posizionati
            DataGridTFV.Rows(DataGridTFV.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridTFV.Rows(0).Selected = False

        End If

        ' Exit Sub keeps normal flow from falling into the handler.
        Exit Sub
lab999:
        ' The message is shown and the SQL text is passed to SalvaInTxtComando. Resume Next then
        ' continues at the statement after the failing one, so the rest of the setup still runs,
        ' possibly on an empty grid.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
