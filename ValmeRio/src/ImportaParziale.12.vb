' Queries a per-machine temporary exchange-rate table, loads the result into a DataTable and binds
' it to DataGridTFV. It then labels, colours, locks, sizes and formats the grid by column
' position, and finally restores a saved scroll position. Every column index used after binding
' depends on the order of the SELECT list, so adding, removing or reordering a selected field
' shifts every header, width and format below. Only the query, connection and binding run under
' the Errore handler; the other stages run under On Error Resume Next, so their failures are
' skipped silently.
Imports System.Data.SqlClient

Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form
    Private Sub RidimensionaTab2()
        ' Building the SQL string ignores errors; the Errore handler is switched on only just
        ' before the connection is opened.
        On Error Resume Next

        Elenco = New DataTable
        sql = " SELECT "
        sql += vbCrLf & " TitoloBreve"
        sql += vbCrLf & " , Sel As Importa"

        ' Picks which language column of CambiWhat is read for both joins; any code other than EN,
        ' ES, PO or FR falls back to IT. The TW value becomes grid column 2 and the CW value
        ' column 3.
        Select Case Id_LinguaClient
            Case "EN"
                sql += vbCrLf & " , TW.EN"
                sql += vbCrLf & " , CW.EN"
            Case "ES"

                sql += vbCrLf & " , TW.ES"
                sql += vbCrLf & " , CW.ES"
            Case "PO"

                sql += vbCrLf & " , TW.PO"
                sql += vbCrLf & " , CW.PO"
            Case "FR"
                sql += vbCrLf & " , TW.FR"
                sql += vbCrLf & " , CW.FR"
            Case Else
                sql += vbCrLf & " , TW.IT"
                sql += vbCrLf & " , CW.IT"

        End Select

        ' These fields become grid columns 4 to 14. IdProgetto, IDNum and IdValutaReport (12 to
        ' 14) are later hidden by the loops that start at index 12.
        sql += vbCrLf & " , IsoValReport"
        sql += vbCrLf & " , IsoVal"
        sql += vbCrLf & " , IsoValReportLoco"
        sql += vbCrLf & " , ReportLoco"
        sql += vbCrLf & " , IsoValReportHq"
        sql += vbCrLf & " , ReportHQ"
        sql += vbCrLf & " , ErrField"
        sql += vbCrLf & " , ErrHQ"
        sql += vbCrLf & " , IdProgetto"
        sql += vbCrLf & " , TP.IDNum"
        sql += vbCrLf & " , TP.IdValutaReport"


        ' The table name is suffixed with NomePc, so each machine reads its own temporary table,
        ' which must already exist when this runs.
        sql += vbCrLf & " FROM TempCambiFissi" & NomePc & " TP"

        ' The inner join drops temporary rows whose IdProgetto has no matching project. The two
        ' left joins keep rows without a CambiWhat match, leaving the description column null.
        sql += vbCrLf & " INNER Join Progetti PR on Pr.id=TP.IdProgetto"


        sql += vbCrLf & " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql += vbCrLf & " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"


        ' Rows are grouped by project, then by the Sel flag, then by report currency and currency.
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " TitoloBreve"
        sql += vbCrLf & " , Sel "
        sql += vbCrLf & " , IsoValReport"
        sql += vbCrLf & " , IsoVal"

        ' From here, a failure jumps to Errore, which shows the message, saves the SQL text and
        ' resumes at the statement after the one that failed.
        On Error GoTo Errore
        Apri_Cs1()
        Dim cmd As New SqlCommand
        Dim Tabella As DataTable = New System.Data.DataTable

        cmd = cs1.CreateCommand
        cmd.CommandText = sql
        Tabella.Clear()
        ' Load reads the whole result set, and the table takes its columns from the reader's
        ' schema. The table then holds the data without the connection.
        Tabella.Load(cmd.ExecuteReader())
        cmd.Dispose()
        DataGridTFV.InitializeLifetimeService()

        DataGridTFV.ReadOnly = False

        DataGridTFV.RowTemplate.ReadOnly = False
        DataGridTFV.RowTemplate.Height = 19
        DataGridTFV.RowTemplate.ReadOnly = False

        ' A null data member binds the BindingSource to the table itself.
        Dim NewBindingSource As New BindingSource(Tabella, Nothing)
        DataGridTFV.DataSource = NewBindingSource

        If Not DataGridTFV.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGridTFV.Columns
                Dim i As Integer = c.Index

                ' This test runs before the localized headers are set, so it matches the query's
                ' column names. Columns whose name starts with one of these prefixes keep the
                ' plain header, and every other column gets an auto-filter header cell.
                If Not DataGridTFV.Columns(i).HeaderText Like "Descr*" And _
                Not DataGridTFV.Columns(i).HeaderText Like "Ref*" And _
                Not DataGridTFV.Columns(i).HeaderText Like "Spunta*" And _
                Not DataGridTFV.Columns(i).HeaderText Like "Check*" Then
                    c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                End If
            Next
        End If
        ' Errors are ignored again from here, so a missing column index in the labelling or
        ' formatting below is skipped rather than reported.
        On Error Resume Next
        Cs_close(cs1, cmd)

        ' Headers are assigned by position: 0 is TitoloBreve, 1 is the Importa flag, 2 and 3 are
        ' the TW and CW descriptions, and 4 and 5 are IsoValReport and IsoVal.
        Select Case Id_LinguaClient
            Case "EN"

                DataGridTFV.Columns(0).HeaderText = "Project"
                DataGridTFV.Columns(1).HeaderText = "Import"
                DataGridTFV.Columns(2).HeaderText = "Rate  at HQ"
                DataGridTFV.Columns(3).HeaderText = "Rate on Field"
                DataGridTFV.Columns(4).HeaderText = "Report Curr"
                DataGridTFV.Columns(5).HeaderText = "Curr"
            Case "ES"
                DataGridTFV.Columns(0).HeaderText = "Proyecto"
                DataGridTFV.Columns(1).HeaderText = "Importación"
                DataGridTFV.Columns(2).HeaderText = "Tasa en la sede"
                DataGridTFV.Columns(3).HeaderText = "Tasa en el Filed"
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


        ' Columns 6 to 9 are the local and HQ report currency codes and amounts, in SELECT order.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFV.Columns(6).HeaderText = "Iso Cur.Report Loco"
                DataGridTFV.Columns(7).HeaderText = "Loco Report"
                DataGridTFV.Columns(8).HeaderText = "Iso Cur. Report Hq"
                DataGridTFV.Columns(9).HeaderText = "HQ Reports"
            Case "ES"
                DataGridTFV.Columns(6).HeaderText = "Moneda del Informe Loco"
                DataGridTFV.Columns(7).HeaderText = "Informe local"
                DataGridTFV.Columns(8).HeaderText = "Moneda del Informe Sede"
                DataGridTFV.Columns(9).HeaderText = "Reportes Sede central"
            Case "PO"
                DataGridTFV.Columns(6).HeaderText = "Moeda Relatório Loco"
                DataGridTFV.Columns(7).HeaderText = "Relatório local"
                DataGridTFV.Columns(8).HeaderText = "Moeda Relatório Hq"
                DataGridTFV.Columns(9).HeaderText = "Relatório da sede"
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


        ' Columns 10 and 11 are ErrField and ErrHQ. Any language not listed gets the same labels
        ' as EN.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFV.Columns(10).HeaderText = "Err on Field"
                DataGridTFV.Columns(11).HeaderText = "Err in HQ"
            Case "ES"
                DataGridTFV.Columns(10).HeaderText = "Err Loco"
                DataGridTFV.Columns(11).HeaderText = "Err HQ"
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
        ' All columns are light yellow except column 1, which is white because it is the only
        ' editable column. Columns from 12 on are hidden.
        With DataGridTFV
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 12 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next
        End With
        ' The grid itself stays editable, but every column except 1 is locked, so the Importa flag
        ' is the only value the user can change.
        With DataGridTFV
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
        DataGridTFV.Columns(0).Width = 150

        ' This repeats the colouring, visibility and locking above with the same values, so the
        ' result is unchanged.
        With DataGridTFV
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 12 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next
        End With
        With DataGridTFV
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

        ' Column 7 is not sized here and column 9 is missing from this list too; both get width
        ' 100 further down. Columns from 12 on are hidden, so they need no width.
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
        With DataGridTFV
            ' Everything from column 4 is centred first, then columns 7 and 9 are overridden to
            ' right alignment.
            For i = 4 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
        End With

        For i = 7 To 7
            DataGridTFV.Columns(i).Width = 100
            DataGridTFV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Numeric values show thousands separators and two decimals, for example 1234.5 shows
            ' as 1,234.50, with separators taken from the current culture.
            DataGridTFV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 9 To 9
            DataGridTFV.Columns(i).Width = 100
            DataGridTFV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridTFV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next


        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next
        ' Scrolling is restored only when the PosDgv1 test passes and PosDaGrid refers to this
        ' grid. If PosStart1 is out of range, the error is ignored and the view stays at the top.
        If Not IsNt(PosDgv1) And PosDaGrid Is DataGridTFV Then
            DataGridTFV.FirstDisplayedScrollingRowIndex = PosStart1
            ' Clears the selection of the first visible row and of row 0 after scrolling.
            DataGridTFV.Rows(DataGridTFV.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridTFV.Rows(0).Selected = False
        End If

        ' Stops normal flow from falling into the error handler.
        Exit Sub
' Shows the error, saves the SQL text through SalvaInTxtComando and continues with the next
' statement, so the grid can end up partly configured.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
