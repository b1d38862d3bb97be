' Fills the grid DataGridTFE from a per-machine TempCambi table joined to Progetti and to
' CambiWhat twice, and lets the user choose rows to import. It builds the SELECT text in the
' shared field sql, runs it on cs1, binds the result, then renames, colours, locks, sizes and
' aligns columns by position. The header, style and width code relies on the column order of the
' SELECT. Errors are ignored while the query is built and while the grid is styled. While the
' query runs, an error goes to Errore2, which shows it and saves the SQL text.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient


Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

#Region "Funzioni di Servizio"



    Private Sub RidimensionaTab3()

        ' Errors while the query text is built are skipped, so a bad value leaves the string
        ' partly built instead of stopping the form.
        On Error Resume Next


        Elenco = New DataTable
        sql = " SELECT "
        sql = sql + vbCrLf + " TitoloBreve"
        sql = sql + vbCrLf + " , Sel As Importa"

        ' Both joined CambiWhat rows read the same language column. Case Else covers IT and any
        ' other code, including an empty one.
        Select Case Id_LinguaClient
            Case "EN"
                sql = sql + vbCrLf + " , TW.EN"
                sql = sql + vbCrLf + " , CW.EN"
            Case "ES"
                sql = sql + vbCrLf + " , TW.ES"
                sql = sql + vbCrLf + " , CW.ES"
            Case "PO"
                sql = sql + vbCrLf + " , TW.PO"
                sql = sql + vbCrLf + " , CW.PO"
            Case "FR"
                sql = sql + vbCrLf + " , TW.FR"
                sql = sql + vbCrLf + " , CW.FR"
            Case Else ' IT
                sql = sql + vbCrLf + " , TW.IT"
                sql = sql + vbCrLf + " , CW.IT"
        End Select

        ' Every row gets the constant 'Euro' as its report currency, shown in grid column 4.
        sql = sql + vbCrLf + " , 'Euro' as IsoValReport"
        sql = sql + vbCrLf + " , IsoVal"
        sql = sql + vbCrLf + " , IsoValReportLoco"
        sql = sql + vbCrLf + " , ReportLoco"
        sql = sql + vbCrLf + " , IsoValReportHq"
        sql = sql + vbCrLf + " , ReportHQ"
        sql = sql + vbCrLf + " , ErrField"
        sql = sql + vbCrLf + " , ErrHQ"

        sql = sql + vbCrLf + " , IdProgetto"
        sql = sql + vbCrLf + " , TP.IDNum"

        ' The table name is built by appending NomePc. The INNER JOIN drops temp rows whose
        ' IdProgetto has no Progetti row. The LEFT JOINs keep rows and return NULL text when
        ' IdWhat has no match.
        sql = sql + vbCrLf + " FROM TempCambi" + NomePc + " TP"
        sql = sql + vbCrLf + " INNER Join Progetti PR on Pr.id=TP.IdProgetto"
        sql = sql + vbCrLf + " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql = sql + vbCrLf + " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        ' Sorting by TitoloBreve then Sel groups each project's rows together, ordered by
        ' selection flag and currency.
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + " TitoloBreve"
        sql = sql + vbCrLf + " , Sel "
        sql = sql + vbCrLf + " , IsoVal"
        ' From here a failure jumps to Errore2. Its Resume Next continues after the failing
        ' statement, so a failed ExecuteReader leaves Dt0 empty and the styling code below still
        ' runs.
        On Error GoTo Errore2

        ' Apri_Cs1 is called before cs1.CreateCommand, which builds the command on that
        ' connection.
        Apri_Cs1()
        Dim cmd As New SqlClient.SqlCommand
        Dim Dt0 As New DataTable
        cmd = cs1.CreateCommand
        cmd.CommandText = sql
        Dt0.Clear()
        ' Load reads the whole reader into Dt0, keeping the SELECT column order: 0 TitoloBreve, 1
        ' Importa, 2 TW text, 3 CW text, 4 to 11 currency, report and error fields, 12 IdProgetto,
        ' 13 IDNum.
        Dt0.Load(cmd.ExecuteReader)
        cmd.Dispose()

        DataGridTFE.InitializeLifetimeService()
        DataGridTFE.ReadOnly = False
        DataGridTFE.RowTemplate.ReadOnly = False
        DataGridTFE.RowTemplate.Height = 19
        DataGridTFE.RowTemplate.ReadOnly = False
        ' The grid creates its columns from Dt0 in that same order, which the index-based code
        ' below depends on.
        Dim BindingData = New BindingSource(Dt0, Nothing)
        DataGridTFE.DataSource = BindingData

        If DataGridTFE.DataSource IsNot Nothing Then
            Dim column As DataGridViewColumn
            For Each column In DataGridTFE.Columns
                Dim i1 = column.Index
                ' At this point headers are still the SQL column names. With the current SELECT
                ' none starts with Descr, Ref, Spunta or Check, so every column gets the filter
                ' header cell.
                If DataGridTFE.Columns(i1).HeaderText Like "Descr*" = False And
                                       DataGridTFE.Columns(i1).HeaderText Like "Ref*" = False And
                                       DataGridTFE.Columns(i1).HeaderText Like "Spunta*" = False And
                                       DataGridTFE.Columns(i1).HeaderText Like "Check*" = False Then

                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                End If

            Next
        End If

        On Error Resume Next
        ' Cs_close gets the connection and command once the rows sit in Dt0, because the grid
        ' works only from the in-memory table.
        Cs_close(cs1, cmd)

        ' Headers are replaced by position. For example, column 1 is Sel aliased as Importa and
        ' becomes "Import" in EN and "Importa" in IT.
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
                DataGridTFE.Columns(3).HeaderText = "Tasa en el Filed"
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


        ' Columns 6 to 9 are the local and HQ report currency and amount pairs.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridTFE.Columns(6).HeaderText = "Iso Cur.Report Loco"
                DataGridTFE.Columns(7).HeaderText = "Loco Report"
                DataGridTFE.Columns(8).HeaderText = "Iso Cur. Report Hq"
                DataGridTFE.Columns(9).HeaderText = "HQ Reports"

            Case "ES"
                DataGridTFE.Columns(6).HeaderText = "Moneda Informe Loco"
                DataGridTFE.Columns(7).HeaderText = "Informe local"
                DataGridTFE.Columns(8).HeaderText = "Moneda del Informe Sede"
                DataGridTFE.Columns(9).HeaderText = "Reportes sede central"

            Case "PO"
                DataGridTFE.Columns(6).HeaderText = "Moeda Relatório Loco"
                DataGridTFE.Columns(7).HeaderText = "Relatório local"
                DataGridTFE.Columns(8).HeaderText = "Moeda Relatório Hq"
                DataGridTFE.Columns(9).HeaderText = "Relatório da sede"

            Case "FR"
                DataGridTFE.Columns(6).HeaderText = "Devise rapport Loco"
                DataGridTFE.Columns(7).HeaderText = "Rapport local"
                DataGridTFE.Columns(8).HeaderText = "Devise rapport du QG"
                DataGridTFE.Columns(9).HeaderText = "Rapport du QG"

            Case Else
                DataGridTFE.Columns(6).HeaderText = "Iso Val Report Loco"
                DataGridTFE.Columns(7).HeaderText = "Report Loco"
                DataGridTFE.Columns(8).HeaderText = "Iso Val Report Hq"
                DataGridTFE.Columns(9).HeaderText = "Report HQ"

        End Select

        ' Case Else, which covers IT, uses the same English texts as EN for the two error columns.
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

        ' Column count and indexes can be short if the query failed, so failures in the styling
        ' below are skipped.
        On Error Resume Next
        With DataGridTFE
            ' Every column is painted yellow first. Then column 1 alone is set back to white to
            ' mark the one cell the user may edit.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            ' Columns 12 and up (IdProgetto, IDNum) stay in the bound table for later lookups but
            ' are hidden.
            For i = 12 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next

        End With

        ' Only column 1 stays writable, so the user can change only the import flag of each row.
        With DataGridTFE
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

        ' Columns 7 and 9 are not sized here because the loops below give them width 100.
        DataGridTFE.Columns(0).Width = 150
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
            ' Columns from 4 onward are centred. Columns 7 and 9 are then overridden below.
            For i = 4 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
        End With

        ' The report amounts are right-aligned with two decimals. For example, 1234.5 shows as
        ' 1,234.50 under an en-US culture.
        For i = 7 To 7
            DataGridTFE.Columns(i).Width = 100
            DataGridTFE.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridTFE.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 9 To 9
            DataGridTFE.Columns(i).Width = 100
            DataGridTFE.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridTFE.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        Me.Cursor = Cursors.Default

        On Error Resume Next

        ' The saved scroll position PosStart1 is applied only when PosDgv1 passes the IsNt test
        ' and PosDaGrid is this grid. The row at the top and row 0 are then deselected so no row
        ' looks chosen.
        If Not IsNt(PosDgv1) And PosDaGrid Is DataGridTFE Then
            DataGridTFE.FirstDisplayedScrollingRowIndex() = PosStart1
            DataGridTFE.Rows(DataGridTFE.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridTFE.Rows(0).Selected = False
        End If

        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
' The handler shows the error and stores the failing SQL through SalvaInTxtComando. Resume Next
' then continues with the statement after the one that failed.
Errore2:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
#End Region

End Class
