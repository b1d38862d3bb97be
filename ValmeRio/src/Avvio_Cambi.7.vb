' Runs the exchange-rate screen, where one set of check boxes picks the rate table that
' DataGridCambi works on and a second set picks the query that lists missing rates in
' DataGridMiss. Each box's click handler unchecks the others in its set, so each set works as a
' single choice, and then reloads through RidimensionaTassiC or one of the Ridimensiona methods.
' Those methods build their SQL in the shared sql field, run it on the connection opened by
' Apri_Cs and bind the rows. In the rate grid, pressing D deletes the current row from the chosen
' table and reloads, and a double-click opens that table's edit form and hides this one.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data.Sql
Imports System.Data.SqlClient

Partial Friend Class Avvio_Cambi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' F12 resets row heights. D deletes the current row at once, with no confirmation, from the
    ''' table that matches whichever of CheckBox1 to CheckBox5 is checked. Other keys do nothing.
    ''' When CheckBox6 is checked, D has no branch, so nothing is deleted.
    ''' </summary>
    Private Sub DataGridCambi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridCambi.KeyUp
        ' Errors in this handler show a message and stop the handler, so the grid is not reloaded.
        On Error GoTo L0

        If DataGridCambi Is Nothing Then
            Exit Sub
        End If

        If CheckBox1.CheckState = CheckState.Checked And
            CheckBox2.CheckState = CheckState.Checked And
            CheckBox3.CheckState = CheckState.Checked And
            CheckBox4.CheckState = CheckState.Checked And
            CheckBox5.CheckState = CheckState.Checked Then
            Exit Sub
        End If

        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridCambi.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCambi.Rows
                r.Height = 19
            Next

        ElseIf eventArgs.KeyCode = Keys.D Then
            If DataGridCambi.CurrentRow Is Nothing Then Exit Sub


            ' Each branch reads the key from the current row under a column name that depends on
            ' the table: idautonumber for CambiInfoEuro and CambiUIC, ID for CambiUN, id for
            ' CambiDiretti, and idRiga, which is matched against the id column of cambifissi.
            Dim id As Double

            If CheckBox1.Checked = True Then
                ' A null key skips both the DELETE and the reload, so a row without an id stays as
                ' it is.
                If IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("idautonumber").Value) = False Then
                    id = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("idautonumber").Value
                    sql = "Delete from CambiInfoEuro where idautonumber =" & id
                    cn.Execute(sql)
                    ' The DELETE runs straight on cn, not through the grid's data source, so the
                    ' grid only drops the row after this reload.
                    RidimensionaTassiC()
                End If
            End If

            If CheckBox2.Checked = True Then
                If IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("idautonumber").Value) = False Then
                    id = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("idautonumber").Value
                    sql = "Delete from CambiUIC where idautonumber =" & id
                    cn.Execute(sql)
                    RidimensionaTassiC()
                End If
            End If

            If CheckBox3.Checked = True Then
                If IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("ID").Value) = False Then
                    id = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("ID").Value
                    sql = "Delete from CambiUN where id =" & id
                    cn.Execute(sql)
                    RidimensionaTassiC()
                End If
            End If


            If CheckBox4.Checked = True Then
                If IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("id").Value) = False Then
                    id = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("id").Value
                    sql = "Delete from CambiDiretti where id =" & id
                    cn.Execute(sql)
                    RidimensionaTassiC()
                End If
            End If

            If CheckBox5.Checked = True Then
                If IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("idRiga").Value) = False Then
                    id = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("idRiga").Value
                    sql = "Delete from cambifissi where id =" & id
                    cn.Execute(sql)
                    RidimensionaTassiC()
                End If
            End If

        Else
        End If
        Exit Sub
L0:
        ' sql is the shared field, so if the error happens before a DELETE is built, the logged
        ' text is whatever statement this form ran last.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Sub

    ''' <summary>
    ''' Only a click that leaves the box checked does anything: it unchecks the other five rate
    ''' boxes and reloads, so the six boxes work as one choice. Unchecking the box itself leaves
    ''' none checked and does not reload.
    ''' </summary>
    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If CheckBox1.CheckState = CheckState.Checked Then
            CheckBox2.CheckState = CheckState.Unchecked
            CheckBox3.CheckState = CheckState.Unchecked
            CheckBox4.CheckState = CheckState.Unchecked
            CheckBox5.CheckState = CheckState.Unchecked
            CheckBox6.CheckState = CheckState.Unchecked
            RidimensionaTassiC()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same single-choice rule as CheckBox1_Click. With this box checked, D deletes
    ''' from CambiUIC.
    ''' </summary>
    Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
        If CheckBox2.CheckState = CheckState.Checked Then
            CheckBox1.CheckState = CheckState.Unchecked
            CheckBox3.CheckState = CheckState.Unchecked
            CheckBox4.CheckState = CheckState.Unchecked
            CheckBox5.CheckState = CheckState.Unchecked
            CheckBox6.CheckState = CheckState.Unchecked
            RidimensionaTassiC()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same rule. With this box checked, D deletes from CambiUN.
    ''' </summary>
    Private Sub CheckBox3_Click(sender As Object, e As EventArgs) Handles CheckBox3.Click
        If CheckBox3.CheckState = CheckState.Checked Then
            CheckBox1.CheckState = CheckState.Unchecked
            CheckBox2.CheckState = CheckState.Unchecked
            CheckBox4.CheckState = CheckState.Unchecked
            CheckBox5.CheckState = CheckState.Unchecked
            CheckBox6.CheckState = CheckState.Unchecked
            RidimensionaTassiC()
        End If
    End Sub

    ''' <summary>
    ''' Besides the rate grid, this also rebuilds the missing-rates grid through
    ''' RidimensionaMissFissi, using whatever CheckBox7 and Check2 hold at that moment.
    ''' </summary>
    Private Sub CheckBox4_Click(sender As Object, e As EventArgs) Handles CheckBox4.Click
        If CheckBox4.CheckState = CheckState.Checked Then
            CheckBox1.CheckState = CheckState.Unchecked
            CheckBox2.CheckState = CheckState.Unchecked
            CheckBox3.CheckState = CheckState.Unchecked
            CheckBox5.CheckState = CheckState.Unchecked
            CheckBox6.CheckState = CheckState.Unchecked
            RidimensionaTassiC()
            RidimensionaMissFissi()
        End If
    End Sub


    ''' <summary>
    ''' Follows the same rule as CheckBox4_Click, and also refreshes the missing-rates grid. With
    ''' this box checked, D deletes from cambifissi.
    ''' </summary>
    Private Sub CheckBox5_Click(sender As Object, e As EventArgs) Handles CheckBox5.Click
        If CheckBox5.CheckState = CheckState.Checked Then
            CheckBox1.CheckState = CheckState.Unchecked
            CheckBox2.CheckState = CheckState.Unchecked
            CheckBox3.CheckState = CheckState.Unchecked
            CheckBox4.CheckState = CheckState.Unchecked
            CheckBox6.CheckState = CheckState.Unchecked
            RidimensionaTassiC()
            RidimensionaMissFissi()
        End If
    End Sub

    ''' <summary>
    ''' Lists postings in partitadoppia, grouped by project, month and currency, that have no rate
    ''' covering their date. The rate is looked up in CambiFissi when CheckBox7 is checked and in
    ''' Cambi otherwise, for the same project, currency and report currency. Check2 picks
    ''' DataFattura instead of DataReport as the date. Example: a posting dated 15 Mar 2023 in a
    ''' non-report currency, with no rate row where Inizio is on or before and Fine on or after that
    ''' date, gives one row for its project with period 2023-3.
    ''' </summary>
    Private Sub RidimensionaMissFissi()

        ' Errors while the SQL is built or the connection is opened are passed over. Handling
        ' moves to L0 once the command is created.
        On Error Resume Next

        sql = " SELECT "
        sql += vbCrLf & " Pr.TitoloBreve"
        If Check2.CheckState = CheckState.Checked Then
            ' Period label for grouping. Style 112 gives yyyymmdd, so nchar(4) keeps the year. The
            ' month is not zero-padded, so 15 Mar 2023 becomes "2023-3 " (nchar pads with a
            ' space). As text "2023-10" would come before "2023-3 ", so the ORDER BY uses the
            ' month as yyyymm.
            sql += vbCrLf & " , CONVERT(nchar(4), DataFattura  , 112)+'-'+CONVERT(nchar(2), Month(DataFattura)  , 112)"
        Else
            sql += vbCrLf & " , CONVERT(nchar(4), DataReport  , 112)+'-'+CONVERT(nchar(2), Month(DataReport)  , 112)"
        End If


        sql += vbCrLf & " , VR.Descrizione   AS Report"
        sql += vbCrLf & " , v.Descrizione AS Curr"
        sql += vbCrLf & " , P.idvaluta"
        sql += vbCrLf & " , P.idProgetto"
        sql += vbCrLf & " FROM partitadoppia P"
        sql += vbCrLf & " INNER JOIN Progetti PR  ON PR.Id =  p.IdProgetto"
        sql += vbCrLf & " INNER JOIN Valute V on V.id = p.IdValuta"
        sql += vbCrLf & " INNER JOIN Valute VR on VR.id = PR.IdValutaReport"
        sql += vbCrLf & " where "
        ' When Id_Progetto is set, for example by a double-click on a fixed-rate row, only that
        ' project is listed. Otherwise, only projects that already have at least one row in the
        ' chosen rate table are listed.
        If IsNt(Id_Progetto) = False Then
            sql += vbCrLf & " P.IdProgetto = " & Id_Progetto
        Else
            If CheckBox7.CheckState = CheckState.Checked Then
                sql += vbCrLf & " EXISTS (SELECT IdProgetto From CambiFissi WHERE IdProgetto = p.idprogetto)"
            Else
                sql += vbCrLf & " EXISTS (SELECT IdProgetto From Cambi WHERE IdProgetto = p.idprogetto)"
            End If
        End If

        sql += vbCrLf & " AND NOT EXISTS"
        If CheckBox7.CheckState = CheckState.Checked Then
            sql += vbCrLf & " (SELECT Tasso FROM CambiFissi AS Cambi"
        Else
            sql += vbCrLf & " (SELECT Tasso FROM Cambi AS Cambi"
        End If
        ' The inner query must match project, posting currency and the project's report currency,
        ' and the rate period must include the posting date at both ends.
        sql += vbCrLf & " WHERE IdValutaReport = PR.IdValutaReport"
        sql += vbCrLf & " AND idprogetto = p.idprogetto"
        sql += vbCrLf & " AND IdValuta = P.idValuta"
        If Check2.CheckState = CheckState.Checked Then
            sql += vbCrLf & " AND Inizio <= P.DataFattura AND Fine >= P.DataFattura)"
        Else
            sql += vbCrLf & " AND Inizio <= P.DataReport AND Fine >= P.DataReport)"
        End If
        ' Postings already in the report currency need no conversion, so they are left out.
        sql += vbCrLf & " AND NOT P.IdValuta = PR.IdValutaReport"
        ' The GROUP BY repeats the SELECT period expression, and the ORDER BY takes its month,
        ' under the same Check2 test. All three must use the same date column, or the query fails.
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " Pr.TitoloBreve"
        If Check2.CheckState = CheckState.Checked Then
            sql += vbCrLf & " , CONVERT(nchar(4), DataFattura  , 112)+'-'+CONVERT(nchar(2), Month(DataFattura)  , 112)"
        Else
            sql += vbCrLf & " , CONVERT(nchar(4), DataReport  , 112)+'-'+CONVERT(nchar(2), Month(DataReport)  , 112)"
        End If
        sql += vbCrLf & " , VR.Descrizione "
        sql += vbCrLf & " , v.Descrizione "
        sql += vbCrLf & " , P.idvaluta"
        sql += vbCrLf & " , P.idProgetto"
        sql += vbCrLf & "  ORDER BY"
        sql += vbCrLf & " Pr.TitoloBreve"
        sql += vbCrLf & " , v.Descrizione "
        If Check2.CheckState = CheckState.Checked Then
            sql += vbCrLf & " , CONVERT(nchar(6), MIN(DataFattura), 112)"
        Else
            sql += vbCrLf & " , CONVERT(nchar(6), MIN(DataReport), 112)"
        End If


        ' Apri_Cs opens cs, the shared connection that the command is created from and that
        ' Cs_close closes after binding.
        Apri_Cs()

        Dim dt As New DataTable
        Command = cs.CreateCommand
        On Error GoTo L0
        Command.CommandText = sql
        ' The query text is also kept in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command.CommandText

        Dim bs As BindingSource
        dt.Clear()

        ' dt.Load reads every row before the command is disposed, so the grid is bound to an
        ' in-memory table and not to an open reader.
        dt.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridMiss.InitializeLifetimeService()

        bs = New BindingSource(dt, Nothing)

        DataGridMiss.ReadOnly = False
        ' ReadOnly is lifted while the grid is bound and its header cells are replaced, and it is
        ' set back afterwards.
        DataGridMiss.DataSource = bs


        If DataGridMiss.DataSource IsNot Nothing Then

            For Each dgvc As DataGridViewColumn In DataGridMiss.Columns

                ' Each column header is wrapped in a DataGridViewAutoFilterColumnHeaderCell, which
                ' is given the old header cell.
                dgvc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvc.HeaderCell)

                dgvc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If


        DataGridMiss.AutoResizeColumns()
        DataGridMiss.AutoResizeRows()


        Cs_close(cs, Command)
        DataGridMiss.ReadOnly = True
        ' Columns are set up by position: 0 is the project, 1 the period, 2 the report currency
        ' and 3 the posting currency, and the id columns after them are hidden. Errors are ignored
        ' here, so a result with fewer columns still loads.
        On Error Resume Next
        DataGridMiss.Columns(0).HeaderText = "Project"
        DataGridMiss.Columns(1).HeaderText = "Date"
        DataGridMiss.Columns(3).HeaderText = "Curr"
        DataGridMiss.Columns(0).Width = 150
        DataGridMiss.Columns(1).Width = 70
        DataGridMiss.Columns(2).Width = 50
        DataGridMiss.Columns(3).Width = 50
        For i = 4 To DataGridMiss.Columns.Count - 1
            DataGridMiss.Columns(i).Visible = False
        Next
        For i = 1 To 1
            DataGridMiss.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        On Error Resume Next


        ' On an empty grid, Rows(0) fails and the error is passed over.
        DataGridMiss.Rows(0).Selected = False

        ' PosDgv1 and PosStart1 are shared fields that hold a row to reselect and a row to scroll
        ' to. An index past the new rows fails quietly and leaves the selection as it was.
        If IsNt(PosDgv1) = False Then

            DataGridMiss.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridMiss.Rows(DataGridMiss.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridMiss.Rows(0).Selected = False
            DataGridMiss.Rows(PosDgv1).Selected = True

        End If

        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        ' Resume Next carries on with the statement after the one that failed, so after a query
        ' error the grid setup still runs on whatever table was loaded.
        Resume Next
    End Sub

    ''' <summary>
    ''' Lists month and currency pairs from PartitaDoppia, across all projects, whose currency has
    ''' no rate in CambiInfoEuro (CheckBox11) or CambiUIC (CheckBox10) with a period covering
    ''' DataFattura. The report column always holds the text Euro, and currency id 1001 is left out.
    ''' </summary>
    Private Sub RidimensionaMiss()

        On Error Resume Next

        ' If neither box is checked, sql is not rebuilt and the previous statement runs again.
        ' Both click handlers here call this only after checking one of the two boxes.
        If CheckBox11.CheckState = CheckState.Checked Or CheckBox10.CheckState = CheckState.Checked Then
            sql = " SELECT"
            sql += vbCrLf & " CONVERT(nchar(4), DataFattura  , 112)+'-'+CONVERT(nchar(2), Month(DataFattura)  , 112)"
            sql += vbCrLf & " , 'Euro' AS Report"
            sql += vbCrLf & " , V.Descrizione AS Curr"
            sql += vbCrLf & " , IdValuta"
            sql += vbCrLf & " FROM PartitaDoppia P"
            sql += vbCrLf & " INNER Join PROGETTI PR on P.IdProgetto = PR.ID"
            sql += vbCrLf & " INNER JOIN Valute V On V.id = P.IdValuta"
            sql += vbCrLf & "  where "
            sql += vbCrLf & "  NOT EXISTS"
            If CheckBox11.CheckState = CheckState.Checked Then
                sql += vbCrLf & "  (SELECT Tasso FROM CambiInfoEuro AS Cambi"
            ElseIf CheckBox10.CheckState = CheckState.Checked Then
                sql += vbCrLf & "  (SELECT Tasso FROM CambiUIC AS Cambi"
            End If
            ' Rates are matched by code: IsoValuta is compared with the posting currency's
            ' Descrizione, looked up again through Valute V3.
            sql += vbCrLf & "  WHERE  IsoValuta = (SELECT Descrizione from Valute V3 where id =P.idValuta)"
            sql += vbCrLf & "  AND Inizio <= P.DataFattura AND Fine >= P.DataFattura)"
            sql += vbCrLf & "  AND NOT P.IdValuta = 1001"
            sql += vbCrLf & "  GROUP BY "
            sql += vbCrLf & " CONVERT(nchar(4), DataFattura  , 112)+'-'+CONVERT(nchar(2), Month(DataFattura)  , 112)"
            sql += vbCrLf & " , V.Descrizione"
            sql += vbCrLf & " , IdValuta"
            sql += vbCrLf & " ORDER BY "
            sql += vbCrLf & "  CONVERT(nchar(6), MIN(DataFattura), 112)"
            sql += vbCrLf & " , V.Descrizione"
        End If


        Apri_Cs()

        Dim dt As New DataTable
        Command = cs.CreateCommand
        On Error GoTo L0
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText

        Dim bs As BindingSource
        dt.Clear()

        dt.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridMiss.InitializeLifetimeService()

        bs = New BindingSource(dt, Nothing)

        DataGridMiss.ReadOnly = False
        DataGridMiss.DataSource = bs


        If DataGridMiss.DataSource IsNot Nothing Then

            For Each dgvc As DataGridViewColumn In DataGridMiss.Columns

                dgvc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvc.HeaderCell)

                dgvc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If


        DataGridMiss.AutoResizeColumns()
        DataGridMiss.AutoResizeRows()


        Cs_close(cs, Command)
        DataGridMiss.ReadOnly = True
        ' Here column 0 is the period, 1 the report text and 2 the currency, and IdValuta after
        ' them is hidden. Only the period column is centred.
        On Error Resume Next
        DataGridMiss.Columns(0).HeaderText = "Period"
        DataGridMiss.Columns(1).HeaderText = "Report"
        DataGridMiss.Columns(2).HeaderText = "Curr"
        DataGridMiss.Columns(0).Width = 70
        DataGridMiss.Columns(1).Width = 50
        DataGridMiss.Columns(2).Width = 50
        For i = 3 To DataGridMiss.Columns.Count - 1
            DataGridMiss.Columns(i).Visible = False
        Next
        For i = 0 To 0
            DataGridMiss.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        On Error Resume Next


        DataGridMiss.Rows(0).Selected = False

        If IsNt(PosDgv1) = False Then

            DataGridMiss.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridMiss.Rows(DataGridMiss.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridMiss.Rows(0).Selected = False
            DataGridMiss.Rows(PosDgv1).Selected = True

        End If

        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        ' As in RidimensionaMissFissi, execution continues after the failed statement, so the grid
        ' is still set up.
        Resume Next
    End Sub

    ''' <summary>
    ''' Follows the same single-choice rule over the six rate boxes. No D delete branch and no
    ''' double-click form go with this box.
    ''' </summary>
    Private Sub CheckBox6_Click(sender As Object, e As EventArgs) Handles CheckBox6.Click
        If CheckBox6.CheckState = CheckState.Checked Then
            CheckBox1.CheckState = CheckState.Unchecked
            CheckBox2.CheckState = CheckState.Unchecked
            CheckBox3.CheckState = CheckState.Unchecked
            CheckBox4.CheckState = CheckState.Unchecked
            CheckBox5.CheckState = CheckState.Unchecked
            RidimensionaTassiC()
        End If
    End Sub
    ''' <summary>
    ''' Opens the edit form for the checked rate table by name through LoadForm, then hides this
    ''' form. For CheckBox1 to CheckBox4 the current row is not read.
    ''' </summary>
    Private Sub DataGridCambi_DoubleClick(sender As Object, e As EventArgs) Handles DataGridCambi.DoubleClick
        If DataGridCambi Is Nothing Then
            Exit Sub
        End If

        If CheckBox1.CheckState = CheckState.Checked Then
            LoadForm("CambInfoEuro", True) : Me.Hide()
        End If
        If CheckBox2.CheckState = CheckState.Checked Then
            LoadForm("cambiUIC", True) : Me.Hide()
        End If
        If CheckBox3.CheckState = CheckState.Checked Then
            LoadForm("cambiUN", True) : Me.Hide()
        End If
        If CheckBox4.CheckState = CheckState.Checked Then
            LoadForm("CambiTabella", True) : Me.Hide()
        End If
        If CheckBox5.CheckState = CheckState.Checked Then

            ' From here on errors are passed over, so a missing IDProgetto or IDValutaReport
            ' column leaves the earlier value in the shared field.
            On Error Resume Next

            If DataGridCambi.CurrentRow Is Nothing Then Exit Sub
            ' Id_Progetto and Id_Valuta are shared fields. While Id_Progetto stays set, it also
            ' narrows RidimensionaMissFissi to this project.
            Id_Progetto = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("IDProgetto").Value
            Id_Valuta = DataGridCambi.Rows(DataGridCambi.CurrentRow.Index).Cells("IDValutaReport").Value
            ' A null project or report currency stops here, before the form opens, so this form
            ' stays visible.
            If IsNt(Id_Progetto) Then Exit Sub
            If IsNt(Id_Valuta) Then Exit Sub


            LoadForm("cambiFissi", True)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' CheckBox7 to CheckBox11 work as one choice for the missing-rates grid. Only a click that
    ''' leaves the box checked clears the others and reloads.
    ''' </summary>
    Private Sub CheckBox11_Click(sender As Object, e As EventArgs) Handles CheckBox11.Click
        If CheckBox11.CheckState = CheckState.Checked Then
            CheckBox8.CheckState = CheckState.Unchecked
            CheckBox10.CheckState = CheckState.Unchecked
            CheckBox9.CheckState = CheckState.Unchecked
            CheckBox7.CheckState = CheckState.Unchecked
            ' Check2 is checked so that the date option shown matches DataFattura, the only date
            ' RidimensionaMiss queries on.
            Check2.CheckState = CheckState.Checked
            RidimensionaMiss()
        End If
    End Sub

    ''' <summary>
    ''' Same as CheckBox11_Click, but RidimensionaMiss looks for rates in CambiUIC.
    ''' </summary>
    Private Sub CheckBox10_Click(sender As Object, e As EventArgs) Handles CheckBox10.Click
        If CheckBox10.CheckState = CheckState.Checked Then
            CheckBox8.CheckState = CheckState.Unchecked
            CheckBox11.CheckState = CheckState.Unchecked
            CheckBox9.CheckState = CheckState.Unchecked
            CheckBox7.CheckState = CheckState.Unchecked
            Check2.CheckState = CheckState.Checked
            RidimensionaMiss()
        End If

    End Sub

    ''' <summary>
    ''' Follows the same single-choice rule and also checks Check2, but the list comes from
    ''' RidimensionaMissUN.
    ''' </summary>
    Private Sub CheckBox9_Click(sender As Object, e As EventArgs) Handles CheckBox9.Click
        If CheckBox9.CheckState = CheckState.Checked Then
            CheckBox8.CheckState = CheckState.Unchecked
            CheckBox10.CheckState = CheckState.Unchecked
            CheckBox11.CheckState = CheckState.Unchecked
            CheckBox7.CheckState = CheckState.Unchecked
            Check2.CheckState = CheckState.Checked
            RidimensionaMissUN()
        End If
    End Sub


    ''' <summary>
    ''' Because CheckBox7 is cleared first, RidimensionaMissFissi looks for rates in Cambi. Check2
    ''' is left as it is, so it still picks DataFattura or DataReport.
    ''' </summary>
    Private Sub CheckBox8_Click(sender As Object, e As EventArgs) Handles CheckBox8.Click
        If CheckBox8.CheckState = CheckState.Checked Then
            CheckBox11.CheckState = CheckState.Unchecked
            CheckBox10.CheckState = CheckState.Unchecked
            CheckBox9.CheckState = CheckState.Unchecked
            CheckBox7.CheckState = CheckState.Unchecked
            RidimensionaMissFissi()
        End If
    End Sub

    ''' <summary>
    ''' With this box checked, RidimensionaMissFissi looks for rates in CambiFissi. As with
    ''' CheckBox8, Check2 is not changed.
    ''' </summary>
    Private Sub CheckBox7_Click(sender As Object, e As EventArgs) Handles CheckBox7.Click
        If CheckBox7.CheckState = CheckState.Checked Then
            CheckBox11.CheckState = CheckState.Unchecked
            CheckBox10.CheckState = CheckState.Unchecked
            CheckBox9.CheckState = CheckState.Unchecked
            CheckBox8.CheckState = CheckState.Unchecked
            RidimensionaMissFissi()
        End If
    End Sub

End Class
