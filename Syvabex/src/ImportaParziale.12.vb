' Loads the rows of the TempCambi table whose name ends with ApriDbSede.NomePc, joined to their
' project and to two CambiWhat labels, into DataGridTFE for review before import. RidimensionaTab3
' builds the SQL with label columns in the client language, loads it into a DataTable, and binds
' that to the grid through a BindingSource. It then localizes headers, colours, hides, locks,
' sizes and formats columns by fixed index. Those indexes depend on the SELECT order, so adding or
' moving a selected field shifts every later step. Finally it restores a saved scroll position.
Imports System.Data.SqlClient
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Private Sub RidimensionaTab3()
        On Error Resume Next
        Elenco = New DataTable()
        sql = " SELECT "
        sql += vbCrLf & " TitoloBreve"
        sql += vbCrLf & " , Sel As Importa"
        ' Any code other than EN, ES, PO or FR falls back to the IT columns. The same rule applies
        ' to every header switch below.
        Select Case Id_LinguaClient
            Case "EN"
                ' Index 2 is the project's CambiWhat label (CW) and index 3 is the temp row's own
                ' label (TW). The header blocks below rely on this order.
                sql += vbCrLf & " , CW.EN"
                sql += vbCrLf & " , TW.EN"
            Case "ES"
                sql += vbCrLf & " , CW.ES"
                sql += vbCrLf & " , TW.ES"
            Case "PO"
                sql += vbCrLf & " , CW.PO"
                sql += vbCrLf & " , TW.PO"
            Case "FR"
                sql += vbCrLf & " , CW.FR"
                sql += vbCrLf & " , TW.FR"
            Case Else
                sql += vbCrLf & " , CW.IT"
                sql += vbCrLf & " , TW.IT"

        End Select


        ' The same literal 'Euro' is returned on every row as column 4.
        sql += vbCrLf & " , 'Euro' as IsoValReport"
        sql += vbCrLf & " , IsoVal"
        sql += vbCrLf & " , IsoValReportLoco"
        sql += vbCrLf & " , ReportLoco"
        sql += vbCrLf & " , IsoValReportHq"
        sql += vbCrLf & " , ReportHQ"
        sql += vbCrLf & " , ErrField"
        sql += vbCrLf & " , ErrHQ"
        sql += vbCrLf & " , IdProgetto"
        sql += vbCrLf & " , TP.IDNum"
        ' The table name is built by appending ApriDbSede.NomePc to TempCambi. The table read
        ' therefore depends on that value.
        sql += vbCrLf & " FROM TempCambi" & ApriDbSede.NomePc & " TP"

        ' INNER JOIN drops temp rows whose IdProgetto has no matching project. The LEFT JOINs keep
        ' rows with no CambiWhat match and leave those label columns null.
        sql += vbCrLf & " INNER Join Progetti PR on Pr.id=TP.IdProgetto"
        sql += vbCrLf & " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql += vbCrLf & " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        ' Rows are sorted by project title, then Sel, then currency, so each project's rows stay
        ' together.
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " TitoloBreve"
        sql += vbCrLf & " , Sel "
        sql += vbCrLf & " , IsoVal"

        ' From here until the next On Error Resume Next, a failure jumps to L20. That handler
        ' reports the error, saves the SQL and resumes at the following statement.
        On Error GoTo L20

        Apri_Cs1()
        Dim cmd As New SqlCommand
        Dim MyTable As New DataTable
        cmd = cs1.CreateCommand
        cmd.CommandText = sql
        MyTable.Clear()
        ' The reader is fully consumed into MyTable. This is why closing the connection afterwards
        ' does not empty the grid.
        MyTable.Load(cmd.ExecuteReader())
        cmd.Dispose()

        DataGridTFE.InitializeLifetimeService()
        DataGridTFE.ReadOnly = False
        DataGridTFE.RowTemplate.ReadOnly = False
        DataGridTFE.RowTemplate.Height = 19
        DataGridTFE.RowTemplate.ReadOnly = False

        ' MyTable is bound through a BindingSource, so the grid columns are generated from the
        ' query fields in SELECT order.
        Dim source1 As New BindingSource(MyTable, Nothing)
        DataGridTFE.DataSource = source1

        If DataGridTFE.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridTFE.Columns
                Dim i As Integer = column.Index
                ' At this point headers still hold the query field names, such as TitoloBreve, EN
                ' or IsoVal. None of these match the excluded prefixes, so every generated column
                ' receives an auto-filter header cell.
                If Not DataGridTFE.Columns(i).HeaderText Like "Descr*" And Not DataGridTFE.Columns(i).HeaderText Like "Ref*" And Not DataGridTFE.Columns(i).HeaderText Like "Spunta*" And Not DataGridTFE.Columns(i).HeaderText Like "Check*" Then
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                End If
            Next
        End If

        ' Errors are ignored from here on, so a missing column index skips that statement instead
        ' of aborting the layout.
        On Error Resume Next

        Cs_close(cs1, cmd)

        ' Headers are replaced after the filter cells are installed, so the localized text is what
        ' the user sees.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFE.Columns(0).HeaderText = "Project"
                DataGridTFE.Columns(1).HeaderText = "Import"
                DataGridTFE.Columns(2).HeaderText = "Rate  at HQ"
                DataGridTFE.Columns(3).HeaderText = "Rate on Field"
                DataGridTFE.Columns(4).HeaderText = "Report Curr"
                DataGridTFE.Columns(5).HeaderText = "Curr"
            Case "ES"
                DataGridTFE.Columns(0).HeaderText = "Proyecto"
                DataGridTFE.Columns(1).HeaderText = "Importación"
                DataGridTFE.Columns(2).HeaderText = "Tasa en la sede"
                DataGridTFE.Columns(3).HeaderText = "Tasa en el Field"
                DataGridTFE.Columns(4).HeaderText = "Moneda Informe"
                DataGridTFE.Columns(5).HeaderText = "Moneda"
            Case "PO"
                DataGridTFE.Columns(0).HeaderText = "Projeto"
                DataGridTFE.Columns(1).HeaderText = "Importação"
                DataGridTFE.Columns(2).HeaderText = "Avalie na sede"
                DataGridTFE.Columns(3).HeaderText = "Taxa em Field"
                DataGridTFE.Columns(4).HeaderText = "Moeda do relatório"
                DataGridTFE.Columns(5).HeaderText = "Moeda"
            Case "FR"
                DataGridTFE.Columns(0).HeaderText = "Projet"
                DataGridTFE.Columns(1).HeaderText = "Importer"
                DataGridTFE.Columns(2).HeaderText = "Taux au siège"
                DataGridTFE.Columns(3).HeaderText = "Taux sur Field"
                DataGridTFE.Columns(4).HeaderText = "Devise du rapport"
                DataGridTFE.Columns(5).HeaderText = "Devise"

            Case Else
                DataGridTFE.Columns(0).HeaderText = "Progetto"
                DataGridTFE.Columns(1).HeaderText = "Importa"
                DataGridTFE.Columns(2).HeaderText = "Tipo Tasso HQ"
                DataGridTFE.Columns(3).HeaderText = "Tipo Tasso Loco"
                DataGridTFE.Columns(4).HeaderText = "Val. Report"
                DataGridTFE.Columns(5).HeaderText = "Valuta"

        End Select

        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFE.Columns(6).HeaderText = "Iso Cur.Report Field"
                DataGridTFE.Columns(7).HeaderText = "Loco Report"
                DataGridTFE.Columns(8).HeaderText = "Iso Cur.Report Hq"
                DataGridTFE.Columns(9).HeaderText = "HQ Reports"
            Case "ES"
                DataGridTFE.Columns(6).HeaderText = "Moneda Informe Loco"
                DataGridTFE.Columns(7).HeaderText = "Informe local"
                DataGridTFE.Columns(8).HeaderText = "Moneda Informe Sede"
                DataGridTFE.Columns(9).HeaderText = "Reportes Sede central"
            Case "PO"
                DataGridTFE.Columns(6).HeaderText = "Moeda Relatório Loco"
                DataGridTFE.Columns(7).HeaderText = "Relatório local"
                DataGridTFE.Columns(8).HeaderText = "Moeda Relatório Hq"
                DataGridTFE.Columns(9).HeaderText = "Relatório da HQ"
            Case "FR"
                DataGridTFE.Columns(6).HeaderText = "Devise rapport Loco"
                DataGridTFE.Columns(7).HeaderText = "Rapport local"
                DataGridTFE.Columns(8).HeaderText = "Devise rapport QG"
                DataGridTFE.Columns(9).HeaderText = "Rapport du QG"
            Case Else
                DataGridTFE.Columns(6).HeaderText = "Iso Val Report Loco"
                DataGridTFE.Columns(7).HeaderText = "Report Loco"
                DataGridTFE.Columns(8).HeaderText = "Iso Val Report Hq"
                DataGridTFE.Columns(9).HeaderText = "Report HQ"
        End Select

        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFE.Columns(10).HeaderText = "Err on Field"
                DataGridTFE.Columns(11).HeaderText = "Err in HQ"
            Case "ES"
                DataGridTFE.Columns(10).HeaderText = "Err Loco"
                DataGridTFE.Columns(11).HeaderText = "Err in HQ"
            Case "PO"
                DataGridTFE.Columns(10).HeaderText = "Err Loco"
                DataGridTFE.Columns(11).HeaderText = "Err HQ"
            Case "FR"
                DataGridTFE.Columns(10).HeaderText = "Err Loco"
                DataGridTFE.Columns(11).HeaderText = "Err QG"
            Case Else
                DataGridTFE.Columns(10).HeaderText = "Err on Field"
                DataGridTFE.Columns(11).HeaderText = "Err in HQ"
        End Select

        On Error Resume Next
        With DataGridTFE
            ' All columns start light yellow. Column 1 (Importa) is then set to white to mark it
            ' as the only editable column, which matches the ReadOnly settings below.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            ' Columns 12 and 13 (IdProgetto and IDNum) stay in the bound data but are hidden from
            ' the user.
            For i = 12 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next

        End With

        With DataGridTFE
            ' The grid is editable as a whole, but per-column ReadOnly locks everything except
            ' column 1. Only the import selection can be changed.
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

        ' Column 7 and column 9 are not sized here; the loops below set them to 100.
        DataGridTFE.Columns(0).Width = 150
        DataGridTFE.Columns(1).Width = 50
        DataGridTFE.Columns(2).Width = 150
        DataGridTFE.Columns(3).Width = 150
        DataGridTFE.Columns(4).Width = 50
        DataGridTFE.Columns(5).Width = 50
        DataGridTFE.Columns(6).Width = 50
        DataGridTFE.Columns(8).Width = 50
        DataGridTFE.Columns(10).Width = 50
        DataGridTFE.Columns(11).Width = 50
        With DataGridTFE
            ' Columns from index 4 onward are centred. The two amount columns 7 and 9 are then
            ' overridden to right alignment.
            For i = 4 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
        End With
        For i = 7 To 7
            DataGridTFE.Columns(i).Width = 100
            DataGridTFE.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' With this format, a value of 1234.5 displays as 1,234.50, using the current
            ' culture's separators.
            DataGridTFE.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        For i = 9 To 9
            DataGridTFE.Columns(i).Width = 100
            DataGridTFE.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridTFE.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        Me.Cursor = Cursors.Default

        On Error Resume Next
        ' The saved scroll position is restored only when the stored grid reference is this grid.
        If Not IsNothing.IsNt(PosDgv1) And PosDaGrid Is DataGridTFE Then
            DataGridTFE.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            ' After scrolling, the selection is cleared on the restored top row and on row 0, so
            ' no row appears selected.
            DataGridTFE.Rows(DataGridTFE.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridTFE.Rows(0).Selected = False
        End If

        ' Exit Sub stops normal flow before it reaches the error handler.
        Exit Sub
L20:
        MsgBox(Err.Description)
        ' The failing SQL text is passed to SalvaInTxtComando before execution resumes. If the
        ' failure happened during the load, MyTable stays empty, but the grid is still bound and
        ' formatted.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
