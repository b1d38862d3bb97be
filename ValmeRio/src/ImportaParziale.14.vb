' Builds and maintains a per-PC grid of projects for a partial import, and handles checkbox clicks
' on four grids. RidimensionaTab4 queries the TempNomiBudget table for this PC, joined to project
' and rate tables, and binds the result to DataGridP. It then styles, localizes, locks and hides
' columns by their position in that query. Each click handler writes the toggled flag back to a
' per-PC temp table with cn.Execute and stores the scroll and row position in PosStart1, PosDgv1
' and PosDaGrid. It then reloads its grid, so the stored position must be set before the reload
' runs. Entering a tab refreshes its data, and the two buttons start rate-parameter imports.
Imports System.Data.SqlClient

Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>The grid whose scroll position and current row PosStart1 and PosDgv1 hold.</summary>
    Private PosDaGrid As DataGridView

    ''' <summary>
    ''' Rebuilds DataGridP from scratch on every call, whether from the tab being entered or from a
    ''' checkbox click, and applies all layout afterwards by column index. The layout therefore
    ''' depends on the exact column order of the SELECT below.
    ''' </summary>
    Private Sub RidimensionaTab4()

        ' Every failing step, such as a column index past the result, shows its message once,
        ' saves the query text, and the rest of the layout still runs.
        On Error GoTo Errore
        ' Starts False on each call and is set on the first error, which keeps later failures
        ' within the same call quiet.
        Dim Segnalato As Boolean


        ' The resulting column indexes are 0 IDAutonumber, 1 Descrizione, 2 Sel, 3 FieldPrev, 4
        ' FieldPrevHQ, 5 and 6 the two language columns, 7 Curr, 8 to 13 the six amounts, 14
        ' RigheImport, 15 RigheHq, 16 ImpIdWhat, 17 ImpCambi and 18 Id. Adding or moving a field
        ' shifts every index used below.
        sql = " SELECT  "

        sql = sql & vbCrLf & "  TP.IDAutonumber"
        sql = sql & vbCrLf & "       ,Descrizione"
        sql = sql & vbCrLf & "       ,TP.Sel"
        sql = sql & vbCrLf & "       ,TP.FieldPrev " 'checkbox Field Prevalente
        sql = sql & vbCrLf & "       ,PR.FieldPrev AS FieldPrevHQ" 'checkbox Field Prevalente in HQ

        ' Any language code other than EN, ES, PO or FR, including an empty one, falls through to
        ' the IT columns. The same choice is made again for the headers further down.
        Select Case Id_LinguaClient
            Case "EN"
                sql = sql & vbCrLf & " , TW.EN"
                sql = sql & vbCrLf & " , CW.EN"
            Case "ES"
                sql = sql & vbCrLf & " , TW.ES"
                sql = sql & vbCrLf & " , CW.ES"
            Case "PO"
                sql = sql & vbCrLf & " , TW.PO"
                sql = sql & vbCrLf & " , CW.PO"
            Case "FR"
                sql = sql & vbCrLf & " , TW.FR"
                sql = sql & vbCrLf & " , CW.FR"
            Case Else
                sql = sql & vbCrLf & " , TW.IT"
                sql = sql & vbCrLf & " , CW.IT"
        End Select

        sql = sql & vbCrLf & "       ,Curr"
        sql = sql & vbCrLf & "       ,Budget"
        sql = sql & vbCrLf & "       ,BudgetSql"
        sql = sql & vbCrLf & " ,AumentiRev1"
        sql = sql & vbCrLf & " ,AumentiSql1"
        sql = sql & vbCrLf & " ,StornoRev1"
        sql = sql & vbCrLf & " ,StornoSql1"
        sql = sql & vbCrLf & " ,RigheImport"
        sql = sql & vbCrLf & " ,RigheHq"
        sql = sql & vbCrLf & "       ,ImpIdWhat"
        sql = sql & vbCrLf & "       ,ImpCambi"
        sql = sql & vbCrLf & "       ,TP.Id"
        ' NomePc is appended to the table name, so each PC reads its own copy of the temp table.
        sql = sql & vbCrLf & " From TempNomiBudget" & NomePc & " TP"
        ' LEFT joins keep every temp row even when no project or CambiWhat row matches; in that
        ' case the joined columns come back as null.
        sql = sql & vbCrLf & " LEFT Join Progetti PR on Pr.id=TP.Id"
        sql = sql & vbCrLf & " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        sql = sql & vbCrLf & " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql = sql & vbCrLf & " Order By descrizione"

        ' Apri_Cs has to run before cs.CreateCommand. The connection stays open until Cs_close,
        ' which comes after the reader has been fully loaded into Elenco.
        Apri_Cs()


        ' A fresh DataTable is created on every reload, so the binding below never reuses rows
        ' from an earlier call.
        Elenco = New DataTable()

        Command = cs.CreateCommand
        Command.CommandText = sql

        Elenco.Clear()
        ' DataTable.Load reads the reader to its end and builds the columns from the result schema
        ' in SELECT order.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGridP.InitializeLifetimeService()

        ' A new BindingSource wraps the new table, which replaces whatever the grid was bound to
        ' before.
        Dim bs1 As New BindingSource(Elenco, Nothing)

        DataGridP.ReadOnly = False
        DataGridP.DataSource = bs1
        If DataGridP.DataSource IsNot Nothing Then
            ' Every column's header is wrapped in an auto-filter header cell built from the
            ' existing header. Each column also gets a 10.2-pixel font, and this is redone on
            ' every reload because the columns are regenerated.
            For Each Col As DataGridViewColumn In DataGridP.Columns
                Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
                Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If


        DataGridP.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGridP.Refresh()

        ' Colors follow the index map. For example, 8 Budget is LightYellow and 9 BudgetSql is
        ' AntiqueWhite, so the remote and available amounts alternate in pairs up to column 15.
        DataGridP.Columns(0).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(1).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(2).DefaultCellStyle.BackColor = Color.White
        DataGridP.Columns(3).DefaultCellStyle.BackColor = Color.White
        DataGridP.Columns(4).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(5).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(6).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGridP.Columns(7).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(8).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(9).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGridP.Columns(10).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(11).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGridP.Columns(12).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(13).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGridP.Columns(14).DefaultCellStyle.BackColor = Color.LightYellow
        DataGridP.Columns(15).DefaultCellStyle.BackColor = Color.AntiqueWhite

        ' Only columns 2 and 3 (Sel and FieldPrev) end up editable. Column 4, FieldPrevHQ, stays
        ' read-only.
        DataGridP.ReadOnly = False
        For i = 0 To 1
            DataGridP.Columns(i).ReadOnly = True
        Next
        For i = 2 To 3
            DataGridP.Columns(i).ReadOnly = False
        Next
        For i = 4 To 13
            DataGridP.Columns(i).ReadOnly = True
        Next
        ' This covers every trailing column from 14 to the end. If the result had fewer than 15
        ' columns, the loop body would simply not run.
        For i = 14 To DataGridP.Columns.Count - 1
            DataGridP.Columns(i).ReadOnly = True
        Next


        DataGridP.Columns(1).Width = 180
        DataGridP.Columns(7).Width = 40

        ' IDAutonumber stays in the grid, hidden, so the click handler can still read it by name.
        DataGridP.Columns(0).Visible = False
        DataGridP.Columns(1).Visible = True

        ' Columns 0, 2 and 7 get no header here. Column 2 gets its header in the next block, and
        ' column 7 keeps its field name, Curr.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridP.Columns(1).HeaderText = "Project -Double Click to Import Budget"
                DataGridP.Columns(3).HeaderText = "Field On Field is prevalent"
                DataGridP.Columns(4).HeaderText = "Field in HQ is Prevalent"
                DataGridP.Columns(5).HeaderText = "Apply Rates In HQ"
                DataGridP.Columns(6).HeaderText = "Apply Rates Available"
                DataGridP.Columns(8).HeaderText = "Budget Remote"
                DataGridP.Columns(9).HeaderText = "Budget Available"
                DataGridP.Columns(10).HeaderText = "Increase Remote"
                DataGridP.Columns(11).HeaderText = "Increase Available"
                DataGridP.Columns(12).HeaderText = "Decrease Remote"
                DataGridP.Columns(13).HeaderText = "Decrease Available"
                DataGridP.Columns(14).HeaderText = "Budgets Rows HQ"
                DataGridP.Columns(15).HeaderText = "Budgets Rows Local"
            Case "ES"
                DataGridP.Columns(1).HeaderText = "Proyecto - Haga doble clic para importar presupuesto"
                DataGridP.Columns(3).HeaderText = "Field en Field es predominante"
                DataGridP.Columns(4).HeaderText = "Field en HQ es predominante"
                DataGridP.Columns(5).HeaderText = "Aplicar tarifas en HQ"
                DataGridP.Columns(6).HeaderText = "Aplicar tarifas disponibles"
                DataGridP.Columns(8).HeaderText = "Presupuesto remoto"
                DataGridP.Columns(9).HeaderText = "Presupuesto disponible"
                DataGridP.Columns(10).HeaderText = "Aumentar remoto"
                DataGridP.Columns(11).HeaderText = "Aumentar disponible"
                DataGridP.Columns(12).HeaderText = "Disminuir remoto"
                DataGridP.Columns(13).HeaderText = "Disminuir disponible"
                DataGridP.Columns(14).HeaderText = "Filas Presupuestos en HQ"
                DataGridP.Columns(15).HeaderText = "Filas Presupuestos en  locales"
            Case "PO"
                DataGridP.Columns(1).HeaderText = "Projeto - Clique duas vezes para importar orçamento"
                DataGridP.Columns(3).HeaderText = "Campona Campo é predominante"
                DataGridP.Columns(4).HeaderText = "Campo na sede é prevalente"
                DataGridP.Columns(5).HeaderText = "Aplicar taxas no HQ"
                DataGridP.Columns(6).HeaderText = "Aplicar taxas disponíveis"
                DataGridP.Columns(8).HeaderText = "Orçamento Remoto"
                DataGridP.Columns(9).HeaderText = "Orçamento disponível"
                DataGridP.Columns(10).HeaderText = "Aumentar o controlo remoto"
                DataGridP.Columns(11).HeaderText = "Aumento disponível"
                DataGridP.Columns(12).HeaderText = "Diminuir Remoto"
                DataGridP.Columns(13).HeaderText = "Diminuir disponível"
                DataGridP.Columns(14).HeaderText = "Orçamentos Linhas HQ"
                DataGridP.Columns(15).HeaderText = "Orçamentos Linhas Locais"
            Case "FR"
                DataGridP.Columns(1).HeaderText = "Projet - Double-cliquez pour importer le budget"
                DataGridP.Columns(3).HeaderText = "Le champ en Champ est prévalent"
                DataGridP.Columns(4).HeaderText = "Le champ en HQ est prévalent"
                DataGridP.Columns(5).HeaderText = "Appliquer les tarifs sur HQ"
                DataGridP.Columns(6).HeaderText = "Appliquer les tarifs disponibles"
                DataGridP.Columns(8).HeaderText = "Budget à distance"
                DataGridP.Columns(9).HeaderText = "Budget disponible"
                DataGridP.Columns(10).HeaderText = "Augmenter à distance"
                DataGridP.Columns(11).HeaderText = "Augmenter disponible"
                DataGridP.Columns(12).HeaderText = "Diminuer à distance"
                DataGridP.Columns(13).HeaderText = "Diminuer disponible"
                DataGridP.Columns(14).HeaderText = "Lignes de budgets au HQ"
                DataGridP.Columns(15).HeaderText = "Lignes de budgets locales"
            Case Else
                DataGridP.Columns(1).HeaderText = "Progetto - Fai doppio clic per importare il budget"
                DataGridP.Columns(3).HeaderText = "Field sul Field è prevalente"
                DataGridP.Columns(4).HeaderText = "Field in HQ è prevalente"
                DataGridP.Columns(5).HeaderText = "Tasso  in HQ"
                DataGridP.Columns(6).HeaderText = "Tasso Presente"
                DataGridP.Columns(8).HeaderText = "Budget remoto"
                DataGridP.Columns(9).HeaderText = "Budget disponibile"
                DataGridP.Columns(10).HeaderText = "Aumenti remoto"
                DataGridP.Columns(11).HeaderText = "Aumenti disponibile"
                DataGridP.Columns(12).HeaderText = "Diminuzioni remoto"
                DataGridP.Columns(13).HeaderText = "Diminuzioni disponibile"
                DataGridP.Columns(14).HeaderText = "Righe budget HQ"
                DataGridP.Columns(15).HeaderText = "Righe budget in loco"
        End Select

        Select Case Id_LinguaClient
            Case "EN"
                ' vbCrLf puts the Ctrl + Z/X hint on a second header line.
                DataGridP.Columns(2).HeaderText = "Import Exchange Rates Application Parameters" + vbCrLf + "(Ctrl + Z/X)"
            Case "ES"
                DataGridP.Columns(2).HeaderText = "Parámetros Aplicación del tipo de cambio" + vbCrLf + "(Ctrl + Z/X)"
            Case "PO"
                DataGridP.Columns(2).HeaderText = "Parâmetros de Aplicação da Taxa de Câmbio" + vbCrLf + "(Ctrl + Z/X)"
            Case "FR"
                DataGridP.Columns(2).HeaderText = "Paramètres d'application du taux de change" + vbCrLf + "(Ctrl + Z/X)"
            Case Else
                DataGridP.Columns(2).HeaderText = "Parametri Applicazione Tassi Cambio" + vbCrLf + "(Ctrl + Z/X)"
        End Select
        DataGridP.Columns(2).Width = 70

        DataGridP.Columns(3).Width = 70
        DataGridP.Columns(4).Width = 70

        DataGridP.Columns(5).Width = 120
        DataGridP.Columns(6).Width = 120


        ' Columns 8 to 13 are the amount columns. For example, under a culture that uses comma
        ' grouping, a value of 1234.5 displays as 1,234.50, right-aligned.
        For i = 8 To 13
            DataGridP.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridP.Columns(i).Width = 100
            DataGridP.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        ' Row counts, ImpIdWhat, ImpCambi and Id are hidden but stay bound, so handlers can still
        ' read Cells("ID").
        For i = 14 To DataGridP.Columns.Count - 1
            DataGridP.Columns(i).Visible = False
        Next

        ' From here on, errors are skipped silently instead of going to Errore. An empty grid,
        ' where Rows(0) does not exist, therefore shows no message.
        On Error Resume Next

        DataGridP.Rows(0).Selected = False
        Cursor.Current = Cursors.Default

        On Error Resume Next

        DataGridP.Rows(0).Selected = False
        Cursor.Current = Cursors.Default

        ' This restores the scroll and selection saved by the last click in this grid, so after a
        ' checkbox toggle the user stays on the row just edited.
        If IsNt(PosDgv1) = False And PosDaGrid Is DataGridP Then

            ' PosStart1 is converted with CInt, so it must hold a value that converts to a row
            ' index.
            DataGridP.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGridP.Rows(DataGridP.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridP.Rows(0).Selected = False

            ' The saved index points to the same row only if the reload returns the same rows in
            ' the same Descrizione order.
            DataGridP.Rows(PosDgv1).Selected = True

        End If

        ' Ends normal execution here so the code does not fall into the error block.
        Exit Sub
Errore:
        If Not Segnalato Then MsgBox(Err.Description) : SalvaInTxtComando(sql)
        Segnalato = True
        ' Resume Next continues with the statement after the one that failed, so the remaining
        ' layout steps still run.
        Resume Next

    End Sub
    ''' <summary>
    ''' Handles clicks on the Sel, FieldPrev and FieldPrevHQ columns of DataGridP by writing a value
    ''' to the database and then reloading the whole grid.
    ''' </summary>
    Private Sub DataGridP_CellMouseClick(ByVal sender As Object, _
              ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles _
                            DataGridP.CellMouseClick
        Dim sm As Integer
        Dim MiaSostituzione As String


        ' Any failure, such as CurrentRow being Nothing, is skipped, and execution continues with
        ' the next statement.
        On Error Resume Next

        If DataGridP Is Nothing Then Exit Sub

        If IsNt(DataGridP.Rows.Count) = True Then Exit Sub


        Select Case DataGridP.Columns(e.ColumnIndex).Name


            Case "ImpIdWhat", "ImpCambi"

        End Select


        Select Case DataGridP.Columns(e.ColumnIndex).Name

            ' FieldPrevHQ is listed here, but the inner Select has no branch for it. A click on it
            ' only saves the position and reloads the grid.
            Case "FieldPrev", "FieldPrevHQ", "Sel"

                If e.RowIndex < 0 Then Exit Sub

                sm = ControllaCheckCell(DataGridP, e.ColumnIndex)

                ' The value written is the negation of the integer that ControllaCheckCell returns
                ' for the clicked column.
                sm = sm * -1

                ' The position is saved before the update so the reload can restore it. PosDaGrid
                ' records which grid it belongs to, and RidimensionaTab4 checks this before
                ' restoring.
                PosStart1 = DataGridP.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGridP.CurrentRow.Index
                PosDaGrid = DataGridP

                Select Case DataGridP.Columns(e.ColumnIndex).Name

                    Case "Sel"

                        ' Rows are matched by Id here, so every temp row sharing that Id receives
                        ' the same Sel value.
                        sql = "update TempNomiBudget" & NomePc & " set Sel = " & sm
                        sql = sql & vbCrLf & " where  Id=" & DataGridP.Rows(DataGridP.CurrentRow.Index).Cells("ID").Value
                        cn.Execute(sql)


                    Case "FieldPrev"
                        ' MiaSostituzione is the clicked column name, FieldPrev in this branch, so
                        ' the SET targets the temp column of the same name.
                        MiaSostituzione = DataGridP.Columns(e.ColumnIndex).Name
                        sql = "update TempNomiBudget" & NomePc & " set " & MiaSostituzione & " = " & sm
                        ' FieldPrev rows are matched on IDAutonumber, unlike Sel, which is matched
                        ' on Id.
                        sql = sql & vbCrLf & " where  IDAutonumber=" & DataGridP.Rows(DataGridP.CurrentRow.Index).Cells("IDAutonumber").Value
                        cn.Execute(sql)

                        'aggiorno field prevalente in hq
                        sql = "UPDATE " & NomeDbSynchro & ".dbo.progetti SET FieldPrev = " & sm
                        ' The same value is then written to progetti in the database named by
                        ' NomeDbSynchro, for the project whose ID the row shows.
                        sql = sql & vbCrLf & " where  ID=" & DataGridP.Rows(DataGridP.CurrentRow.Index).Cells("ID").Value
                        cn.Execute(sql)


                End Select

                ' Reruns the full query and layout, which also restores the position saved above.
                RidimensionaTab4()

        End Select


    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the cell data error. Cancel is
    ''' left at its default value.
    ''' </summary>
    Private Sub DataGridP_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridP.DataError

        Dim Msg As String = e.ToString()
        e.ThrowException = False

        ' notice we did not change the Cancel property

    End Sub

    ''' <summary>
    ''' Uses the same toggle-and-write flow as DataGridP, but on DataGrid1 and reloading through
    ''' Ridimensiona.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, _
              ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles _
              DataGrid1.CellMouseClick
        Dim sm As Integer
        Dim MiaSostituzione As String


        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub


        Select Case DataGrid1.Columns(e.ColumnIndex).Name


            Case "ImpIdWhat", "ImpCambi"

        End Select


        Select Case DataGrid1.Columns(e.ColumnIndex).Name

            Case "FieldPrev", "FieldPrevHQ", "Sel"

                sm = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                sm = sm * -1

                ' PosDaGrid is set to DataGrid1, so the restore block in RidimensionaTab4 does not
                ' act on this saved position.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                PosDaGrid = DataGrid1

                Select Case DataGrid1.Columns(e.ColumnIndex).Name

                    Case "Sel"

                        sql = "update TempNomiBudget" & NomePc & " set Sel = " & sm
                        sql = sql & vbCrLf & " where  Id=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
                        cn.Execute(sql)


                    Case "FieldPrev"
                        MiaSostituzione = DataGrid1.Columns(e.ColumnIndex).Name
                        ' As in the DataGridP handler, the temp row is matched on IDAutonumber and
                        ' then mirrored to progetti in the NomeDbSynchro database.
                        sql = "update TempNomiBudget" & NomePc & " set " & MiaSostituzione & " = " & sm
                        sql = sql & vbCrLf & " where  IDAutonumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDAutonumber").Value
                        cn.Execute(sql)


                        'aggiorno field prevalente in hq
                        sql = "UPDATE " & NomeDbSynchro & ".dbo.progetti SET FieldPrev = " & sm
                        sql = sql & vbCrLf & " where  ID=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
                        cn.Execute(sql)


                End Select

                ' Ridimensiona runs after both writes, so the grid is rebuilt from the updated
                ' data.
                Ridimensiona()


        End Select


    End Sub

    ''' <summary>
    ''' Toggles the Importa flag of a row in TempCambiFissi for this PC and then reloads that grid
    ''' through RidimensionaTab2.
    ''' </summary>
    Private Sub DataGridTFV_CellMouseClick(ByVal sender As Object, _
              ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles _
              DataGridTFV.CellMouseClick
        Dim sm As Integer

        On Error Resume Next

        If DataGridTFV Is Nothing Then Exit Sub

        If IsNt(DataGridTFV.Rows.Count) = True Then Exit Sub
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub

        Select Case DataGridTFV.Columns(e.ColumnIndex).Name

            Case "Importa"

                sm = ControllaCheckCell(DataGridTFV, e.ColumnIndex)
                sm = sm * -1
                PosStart1 = DataGridTFV.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGridTFV.CurrentRow.Index
                PosDaGrid = DataGridTFV


                If DataGridTFV.Columns(e.ColumnIndex).Name = "Importa" Then

                    ' The clicked Importa column is stored in the Sel column of the temp table,
                    ' matched by IDProgetto, so every row with that project ID is updated.
                    sql = "update TempCambiFissi" & NomePc & " set Sel = " & sm
                    sql = sql & vbCrLf & " where  IDProgetto=" & DataGridTFV.Rows(DataGridTFV.CurrentRow.Index).Cells("IDProgetto").Value
                    cn.Execute(sql)

                End If

                RidimensionaTab2()

        End Select


    End Sub
    ''' <summary>
    ''' Works like the DataGridTFV handler but targets TempCambi for this PC and reloads through
    ''' RidimensionaTab3.
    ''' </summary>
    Private Sub DataGridTFE_CellMouseClick(ByVal sender As Object, _
              ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles _
              DataGridTFE.CellMouseClick

        Dim sm As Integer

        On Error Resume Next

        If DataGridTFE Is Nothing Then Exit Sub

        If IsNt(DataGridTFE.Rows.Count) = True Then Exit Sub
        ' A click on a header cell toggles nothing.
        If e.RowIndex < 0 Then Exit Sub

        Select Case DataGridTFE.Columns(e.ColumnIndex).Name

            Case "Importa"

                sm = ControllaCheckCell(DataGridTFE, e.ColumnIndex)
                sm = sm * -1
                PosStart1 = DataGridTFE.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGridTFE.CurrentRow.Index
                PosDaGrid = DataGridTFE

                If DataGridTFE.Columns(e.ColumnIndex).Name = "Importa" Then

                    ' Matched by IDProgetto, so every TempCambi row for the project gets the same
                    ' Sel value.
                    sql = "update TempCambi" & NomePc & " set Sel = " & sm
                    sql = sql & vbCrLf & " where  IDProgetto=" & DataGridTFE.Rows(DataGridTFE.CurrentRow.Index).Cells("IDProgetto").Value
                    cn.Execute(sql)

                End If

                RidimensionaTab3()

        End Select

    End Sub

    ''' <summary>
    ''' Refreshes the fixed-rate data before the tab's grid is shown.
    ''' </summary>
    Private Sub TabPage2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.Enter

        On Error Resume Next

        ' Closing first lets Open run even if the connection was left open. If the connection is
        ' already closed, the Close error is skipped by Resume Next.
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)

        ' Runs while cn_Synchro is open. The connection is closed again before the grid reload,
        ' which does not use it.
        ProcControllaCambiFissiLoco()

        cn_Synchro.Close()


        RidimensionaTab2()


    End Sub

    Private Sub TabPage3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage3.Enter

        On Error Resume Next

        ' Uses the same close, reopen and close sequence as TabPage2, but around the euro-rate
        ' check.
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiEuroLoco()

        cn_Synchro.Close()
        RidimensionaTab3()


    End Sub

    ''' <summary>
    ''' Only reloads the grid. No synchro connection is opened for this tab.
    ''' </summary>
    Private Sub TabPage4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage4.Enter
        On Error Resume Next

        RidimensionaTab4()


    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Shows the AppStarting cursor while the import and the DataGrid1 reload run. If either
        ' call throws, the cursor is not reset to the default.
        Cursor = Cursors.AppStarting
        ImportaParametriCambi()
        Ridimensiona()

        Cursor = Cursors.Default

    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Cursor = Cursors.AppStarting
        ' Runs the fixed-rate import without reloading any grid. Fresh data appears on the next
        ' entry into TabPage2.
        ImportaParametriCambiFissi()

        Cursor = Cursors.Default
    End Sub


End Class
