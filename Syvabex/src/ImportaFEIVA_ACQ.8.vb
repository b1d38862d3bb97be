' Event handlers and a refresh routine for the invoice-line grids of a purchase-invoice import
' form, all working on the per-workstation table FE_Temp plus NomePc. DataGrid3's cell events
' record the current row ID (N_riga), column name (NomeCella) and pre-edit value (SalvaValore).
' EditingControlShowing then hooks the combo editor, and a combo selection writes the chosen
' account, badge or VAT treatment back to the table with its derived fields. After each such
' write, RidimensionaDettaglio reloads DataGrid1 from that same table. The handlers share the
' form-level sql, N_riga, NomeCella and PosDgv3, so a cell must be entered before its combo
' selection is handled.
Imports System.Data.SqlClient
Imports ADODB


Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes only the Causale column of DataGrid4 back to the temp table. Edits to any other
    ''' column are undone by putting back SalvaValore.
    ''' </summary>
    Private Sub DataGrid4_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid4.CellEndEdit
        If DataGrid4 Is Nothing Then Exit Sub
        If IsNt(DataGrid4.Rows.Count) Then Exit Sub
        If IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("id").Value) Then Exit Sub
        PosDgv1 = DataGrid4.CurrentRow.Index
        Dim Cname As String = (DataGrid4.Columns(e.ColumnIndex).Name)
        Dim Gi As Int32 = e.ColumnIndex
        ' Like with a pattern that has no wildcards acts as a plain comparison. Every column
        ' except Causale is reverted, which makes it the only column whose edits are kept.
        If Not Cname Like "Causale" Then
            DataGrid4.Rows(PosDgv1).Cells(Cname).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        ' A Causale cleared to DBNull is also reverted rather than saved as an empty value.
        If IsDBNull(DataGrid4.Rows(PosDgv1).Cells(Cname).Value) = True Then
            DataGrid4.Rows(PosDgv1).Cells(Cname).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If
        If Cname = "Causale" Then
            With rrcd1
                sql = "Select  " & Cname & " FROM FE_Temp" & NomePc
                sql = sql & vbCrLf & " where  id=" & DataGrid4.Rows(PosDgv1).Cells("id").Value
                ' The SELECT lists only the edited column, so Fields(0) is Causale. A keyset
                ' cursor with pessimistic locking gives an updatable single-row recordset keyed on
                ' id.
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Try
                    .Fields(0).Value = DataGrid4.Rows(PosDgv1).Cells(Cname).Value
                    .Update()
                Finally
                    ' If Update failed, the recordset would still be in edit mode, so the pending
                    ' change is discarded before Close. The EOF/BOF test skips this when no row
                    ' matched the id and there is no current record.
                    If Not .EOF AndAlso Not .BOF AndAlso .EditMode <> EditModeEnum.adEditNone Then .CancelUpdate()
                    .Close()
                End Try
            End With
        End If
        SalvaValore = ""
        Exit Sub
    End Sub

    ''' <summary>
    ''' DataGrid4 binding or format errors are shown to the user and then suppressed, so the grid
    ''' keeps running.
    ''' </summary>
    Private Sub DataGrid4_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGrid4.DataError
        Dim anError As String = e.ToString()
        MsgBox(anError)
        e.ThrowException = False
    End Sub

    Private Sub DataGrid4_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid4.KeyUp
        On Error Resume Next
        If DataGrid4 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' RowTemplate only affects rows created afterwards, so rows already in the grid are
            ' resized one by one.
            DataGrid4.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid4.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
    ''' <summary>
    ''' Hooks the combo editor of the BLine, CBadge and CBTraiva columns, chosen by NomeCella as set
    ''' in CellEnter/CellBeginEdit. For BLine it also shades the CBadge cell: LightYellow when
    ''' F_UsaBadge is False for the row's IdConto, White otherwise.
    ''' </summary>
    Private Sub DataGrid3_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles DataGrid3.EditingControlShowing
        If NomeCella = "BLine" Then
            Dim cmb As ComboBox = CType(e.Control, ComboBox)
            If cmb IsNot Nothing Then
                ' The grid reuses one editing control across cells. Removing the handler before
                ' adding it keeps a single subscription, so each selection runs the database
                ' updates once.
                RemoveHandler cmb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler cmb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                If DataGrid3.Columns("CBadge") IsNot Nothing Then
                    Dim R As Integer = DataGrid3.CurrentRow.Index
                    If IsNt(DataGrid3.Rows(R).Cells("IdConto").Value) = False Then
                        Dim C_Conto As Double = DataGrid3.Rows(R).Cells("IdConto").Value
                        If F_UsaBadge(C_Conto) = False Then
                            DataGrid3.Rows(R).Cells("CBadge").Style.BackColor = Color.LightYellow
                        Else
                            DataGrid3.Rows(R).Cells("CBadge").Style.BackColor = Color.White
                        End If
                    End If
                End If
            End If
        End If
        If NomeCella = "CBadge" Then
            Dim cmb As ComboBox = CType(e.Control, ComboBox)
            If cmb IsNot Nothing Then
                RemoveHandler cmb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler cmb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        End If
        If NomeCella = "CBTraiva" Then
            Dim cmb As ComboBox = CType(e.Control, ComboBox)
            If cmb IsNot Nothing Then
                RemoveHandler cmb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler cmb.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        End If

    End Sub
    ''' <summary>
    ''' Saves the combo selection for the current cell to FE_Temp, using N_riga as the row ID and
    ''' NomeCella to choose the branch, then reloads the detail grid.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Stringa = String.Format("Row: {0}, Column: {1}", DataGrid3.CurrentCell.RowIndex, DataGrid3.CurrentCell.ColumnIndex)
        On Error Resume Next
        Dim cmb As ComboBox = CType(sender, ComboBox)
        If cmb Is Nothing Then Exit Sub

        On Error Resume Next
        Dim PosDgv3 As Integer = DataGrid3.CurrentRow.Index
        If DataGrid3.Columns("BLine") IsNot Nothing Then
            If cmb IsNot Nothing And cmb.SelectedValue.ToString IsNot Nothing Then
                ' While the combo is still binding, SelectedValue can be the DataRowView itself.
                ' Its ToString returns the type name, so those transient events are ignored.
                If cmb.SelectedValue.ToString Like "System.Data.DataRowView" Then
                    Exit Sub
                End If
                If NomeCella = "BLine" Then
                    C_Conto = cmb.SelectedValue.ToString

                    If IsNt(C_Conto) Then Exit Sub


                    If IsNt(C_Conto) = False Then
                        On Error GoTo Errore_
                        ' Order matters. The account is set on the clicked row first, and its
                        ' project is looked up from CONTI. The same account is then copied to the
                        ' other rows.
                        sql = "Update FE_Temp" & NomePc & " Set IdConto = " & C_Conto & " where ID = " & N_riga
                        cn.Execute(CommandText:=sql)
                        'Cerca IdProgetto
                        sql = "Update FE_Temp" & NomePc & " Set IdProgetto = (Select IdProgetto from CONTI Where idconto = FE_Temp" & NomePc & ".idconto)   where ID = " & N_riga
                        cn.Execute(CommandText:=sql)
                        ' Gives every row the chosen account when its AliquotaIVA equals the
                        ' AliquotaIVAT of the clicked row, so lines with the same rate share one
                        ' account.
                        sql = "Update FE_Temp" & NomePc & " Set IdConto = " & C_Conto

                        sql = sql & vbCrLf & " where AliquotaIVA = (Select AliquotaIVAT from FE_Temp" & NomePc & "  Where ID = " & N_riga & ")"
                        cn.Execute(CommandText:=sql)
                        'For tutta la fattura
                        'Cerca IdProgetto e conto gruppo
                        sql = "Update FE_Temp" & NomePc & " Set IdProgetto = (Select IdProgetto from CONTI Where idconto = FE_Temp" & NomePc & ".idconto)   where IDConto > 0 "
                        cn.Execute(CommandText:=sql)
                        ' This update has no WHERE clause, so IdGruppo is recomputed for every
                        ' row. A row whose IdConto has no match in Conti gets NULL from the
                        ' subquery.
                        sql = "Update FE_Temp" & NomePc & " Set IdGruppo = (Select IdGruppocoge from Conti where IDConto = FE_Temp" & NomePc & ".idconto)"
                        cn.Execute(CommandText:=sql)
                        If DataGrid3.Columns("CBadge") IsNot Nothing Then
                            If (IsNt(C_Conto) = False) And Not IsDBNull(PosDgv3) Then
                                ' When the chosen account does not use badges, the row's badge
                                ' name is cleared and IdContattobadge is reset to 0, so a stale
                                ' badge does not stay attached.
                                If F_UsaBadge(C_Conto) = False Then
                                    DataGrid3.Rows(PosDgv3).Cells("CBadge").Style.BackColor = Color.LightYellow

                                    sql = "Update FE_Temp" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & N_riga
                                    cn.Execute(CommandText:=sql)
                                End If
                            End If
                        End If
                    End If

                    ' For badge accounts, the badge combo column is added and the cells are
                    ' refilled so the user can pick a badge next.
                    If F_UsaBadge(C_Conto) = True Then
                        L_BadgeCol = True
                        AddComboBadge() : FillCella()

                    End If
                    ' C_Conto is form-level, so it is zeroed to keep the next event from reusing
                    ' this account.
                    C_Conto = 0
                    RidimensionaDettaglio()

                End If
                If NomeCella = "CBadge" Then
                    ' The selected contact ID is stored as IdContattoBadge, and its display name
                    ' from F_Badge is stored in Badge.
                    Dim C_BadgeI As Double = cmb.SelectedValue.ToString

                    If IsNt(C_BadgeI) Then Exit Sub
                    If IsNt(C_BadgeI) = False Then
                        C_BadgeO = F_Badge(C_BadgeI)
                        On Error GoTo Errore_
                        sql = "Update FE_Temp" & NomePc & " Set IdContattoBadge = " & C_BadgeI & " where ID = " & N_riga
                        cn.Execute(CommandText:=sql)
                        ' Single quotes are doubled so the name can sit inside the SQL string
                        ' literal.
                        sql = "Update FE_Temp" & NomePc & " Set Badge = '" & Replace(C_BadgeO, "'", "''") & "' where ID = " & N_riga
                        cn.Execute(CommandText:=sql)
                    End If
                    C_BadgeI = 0
                    RidimensionaDettaglio()

                End If
            End If
        End If
        If DataGrid3.Columns("CBTraiva") IsNot Nothing Then
            If cmb IsNot Nothing And cmb.SelectedValue.ToString IsNot Nothing Then
                If cmb.SelectedValue.ToString Like "System.Data.DataRowView" Then
                    Exit Sub
                End If


                If NomeCella = "CBTraiva" Then
                    C_Traiva = cmb.SelectedValue.ToString


                    If IsNt(C_Traiva) = False Then
                        On Error GoTo Errore_
                        ' SezIva and Tipoiva are written to every row of the table, not only to
                        ' N_riga.
                        sql = "UPDATE FE_Temp" & NomePc & " set SezIva =" & Sezionale_Iva
                        cn.Execute(CommandText:=sql)
                        sql = "UPDATE FE_Temp" & NomePc & " set Tipoiva ='" & Replace(Tipoiva, "'", "''") & "'"
                        cn.Execute(CommandText:=sql)
                        sql = "Update FE_Temp" & NomePc & " Set IdTraiva = " & C_Traiva & " where ID = " & N_riga
                        cn.Execute(CommandText:=sql)

                        ' The deduction percentage comes from the IvaTrattamento row whose
                        ' idAutonumber equals the new IdTraiva. An unmatched treatment yields
                        ' NULL, which the next statement turns into 0.
                        sql = "Update FE_Temp" & NomePc & " Set QuotaDeduzione = "
                        sql = sql & vbCrLf & "(SELECT QuotaDetrazione From IvaTrattamento where idAutonumber =FE_Temp" & NomePc & ".IdTraiva )"
                        sql = sql & vbCrLf & "where ID = " & N_riga
                        cn.Execute(CommandText:=sql)

                        sql = "Update FE_Temp" & NomePc & " Set QuotaDeduzione = 0 where QuotaDeduzione is null"
                        cn.Execute(CommandText:=sql)

                        sql = "Update FE_Temp" & NomePc & " Set Deducibile = "
                        sql = sql & vbCrLf & "(SELECT DetrazioneIva From IvaTrattamento where idAutonumber =FE_Temp" & NomePc & ".IdTraiva )"
                        sql = sql & vbCrLf & "where ID = " & N_riga
                        cn.Execute(CommandText:=sql)

                        sql = "Update FE_Temp" & NomePc & " Set Deducibile = 0 where Deducibile IS NULL "
                        cn.Execute(CommandText:=sql)

                        ' With a zero deduction share, Deducibile is forced to 0 whatever
                        ' IvaTrattamento said.
                        sql = "Update FE_Temp" & NomePc & " Set Deducibile = 0 where QuotaDeduzione =0"
                        cn.Execute(CommandText:=sql)
                        ' Recomputed for every row with a non-zero share. For example, Imposta
                        ' 22.00 with QuotaDeduzione 40 gives Round(22.00 * 40 / 100, 2) = 8.80.
                        ' Rows with a zero share keep their previous QuotaIvaDed.
                        sql = "Update FE_Temp" & NomePc & " Set QuotaIvaDed = "
                        sql = sql & vbCrLf & " Round(Imposta * QuotaDeduzione  /100, 2)"
                        sql = sql & vbCrLf & " where NOT (QuotaDeduzione IS NULL or QuotaDeduzione =0)"
                        cn.Execute(CommandText:=sql)
                        ' The footer totals and the grid cells are refreshed after the deductible
                        ' amounts change.
                        RidimensionaPiede()
                        FillCella()

                    End If
                    C_Traiva = 0
                    RidimensionaDettaglio()

                End If
            End If
        End If
        On Error Resume Next
        Exit Sub
' Reached only from the On Error GoTo sections that run the SQL updates. The error is shown, the
' failing statement is passed to SalvaInTxtComando, and Resume Next goes on with the following
' statement.
Errore_:        MsgBox(Err.Description)
        SalvaInTxtComando(sql) : Resume Next
    End Sub


    ''' <summary>
    ''' Records the clicked row's ID in N_riga and its scroll and row position. These are the values
    ''' the combo handler later uses as the target row.
    ''' </summary>
    Private Sub DataGrid3_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid3.CellMouseClick
        On Error Resume Next
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        If IsNt(DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value) Then Exit Sub
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        ' On Error Resume Next is already active, so if CurrentRow cannot be read, PosDgv3 stays 0
        ' instead of keeping the previous row.
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        Dim NomeColonna As String = DataGrid3.Columns(e.ColumnIndex).Name
    End Sub

    ''' <summary>
    ''' Runs when editing starts. It records the row, the column name that picks the combo branch,
    ''' and the value before the edit.
    ''' </summary>
    Private Sub DataGrid3_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid3.CellBeginEdit
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        On Error Resume Next
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value
        NomeCella = DataGrid3.Columns(e.ColumnIndex).Name
        ' Cleared first so a failed read under Resume Next leaves an empty value rather than one
        ' from another cell.
        SalvaValore = ""
        SalvaValore = DataGrid3.Rows(PosDgv3).Cells(NomeCella).Value

    End Sub
    ''' <summary>
    ''' Same bookkeeping as CellBeginEdit, done on every cell entry, so N_riga and NomeCella follow
    ''' keyboard navigation too.
    ''' </summary>
    Private Sub DataGrid3_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid3.CellEnter
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        On Error Resume Next
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value
        NomeCella = DataGrid3.Columns(e.ColumnIndex).Name
        SalvaValore = ""
        SalvaValore = DataGrid3.Rows(PosDgv3).Cells(NomeCella).Value
    End Sub

    ''' <summary>
    ''' DataGrid3 errors are suppressed without a message, unlike DataGrid4.
    ''' </summary>
    Private Sub DataGrid3_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGrid3.DataError
        Dim anError As String = e.ToString()
        e.ThrowException = False
    End Sub


    ''' <summary>
    ''' Rebuilds DataGrid1 from the temp table joined to Conti and PROGETTI, then applies the column
    ''' layout. Columns are cleared first so the new binding creates a fresh set from the query
    ''' schema.
    ''' </summary>
    Public Sub RidimensionaDettaglio()
        On Error Resume Next
        DataGrid1.Columns.Clear()
        On Error GoTo Errore_
        sql = " SELECT"
        sql = sql & vbCrLf & " F.ID"
        sql = sql & vbCrLf & " , F.IdProgetto"
        sql = sql & vbCrLf & " , F.IdConto"
        sql = sql & vbCrLf & " , F.IdContoIva"
        sql = sql & vbCrLf & " , F.NumeroLinea"
        sql = sql & vbCrLf & " , F.Descrizione"
        sql = sql & vbCrLf & " , F.Quantita"
        sql = sql & vbCrLf & " , F.PrezzoUnitario"
        sql = sql & vbCrLf & " , F.PrezzoTotale"
        sql = sql & vbCrLf & " , F.AliquotaIVA"
        sql = sql & vbCrLf & " , F.QuotaIVA"
        sql = sql & vbCrLf & " , F.PrezzoTotale+F.QuotaIVA as Totale"
        sql = sql & vbCrLf & " , P.TitoloBreve As Progetto"
        ' Option10 sets the order of the Check1 label: report code first when checked, account
        ' name first otherwise.
        If Option10.Checked = True Then
            sql = sql & vbCrLf & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql = sql & vbCrLf & "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If

        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & " Left Join Conti C ON C.IdConto = F.IdConto"
        sql = sql & vbCrLf & " Left Join PROGETTI P ON P.Id = F.IdProgetto"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (NOT (F.Id IS NULL))"
        ' Lines whose taxable amount plus VAT is zero are not shown.
        sql = sql & vbCrLf & " AND NOT F.PrezzoTotale+F.QuotaIVA =0"
        sql = sql & vbCrLf & " ORDER BY F.ID"
        Apri_Cs2()

        Dim MyTable As DataTable = New DataTable()

        Command01 = cs2.CreateCommand()
        Command01.CommandText = sql
        MyTable.Clear()
        ' Load reads the whole result into the DataTable, so cs2 can be closed further down while
        ' the grid stays bound.
        MyTable.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bs As BindingSource = New BindingSource(MyTable, Nothing)
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs


        If DataGrid1.DataSource Is Nothing = False Then
            For Each dc As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell so the user can filter by
                ' column.
                dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
                dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        cs2.Close()
        DataGrid1.Refresh()

        FormattaDettaglio()

        On Error Resume Next
        ' Column positions follow the SELECT order: 0-4 are ID, IdProgetto, IdConto, IdContoIva
        ' and NumeroLinea; 5 is Descrizione; 6-11 are the numeric fields up to Totale; 12 is
        ' Progetto; 13 is Check1. Changing the SELECT shifts these indexes.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Width = 280

        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(7).Width = 90
        DataGrid1.Columns(8).Width = 90
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 80
        DataGrid1.Columns(11).Width = 90
        DataGrid1.Columns(12).Width = 150

        DataGrid1.Columns(13).Width = 250
        DataGrid1.Columns(12).HeaderText = "Progetto"
        DataGrid1.Columns(13).HeaderText = "Budget Line"
        DataGrid1.Columns(4).HeaderText = "NumeroLinea"
        DataGrid1.Columns(5).HeaderText = "Descrizione"
        DataGrid1.Columns(6).HeaderText = "Quantita"
        DataGrid1.Columns(7).HeaderText = "Pr. Unitario"
        DataGrid1.Columns(8).HeaderText = "Imponibile"
        DataGrid1.Columns(9).HeaderText = "Al. IVA"
        DataGrid1.Columns(10).HeaderText = "IVA"

        ' These loops run after the widths above, so their values win. For example, column 6 ends
        ' at 90 instead of 50, and column 10 ends at 70 instead of 80.
        For i = 6 To 6
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        For i = 7 To 8
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next
        For i = 9 To 9
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 60
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next
        For i = 10 To 10
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 70
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 11 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        Exit Sub
' Any error in the refresh is skipped and execution goes on with the next statement, so a partial
' layout is still applied.
Errore_:
        Resume Next
    End Sub

End Class
