' Handles editing in the detail grids of an invoice import form, where each edit is saved to the
' temporary table named "FE_Temp" plus NomePc. DataGrid4 keeps only edits to its "Causale" column
' and writes them to that table through an ADODB recordset. DataGrid3's cell events store the
' current row ID (N_riga), column name (NomeCella) and previous value (SalvaValore) in form-level
' fields. The shared ComboBox_SelectedIndexChanged handler then reads those fields, rather than
' its own arguments, to build SQL updates. After its updates it calls RidimensionaDettaglio, which
' reloads DataGrid1 from the temporary table joined with Conti and PROGETTI and lays out its
' columns by position.
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form


    Private Sub DataGrid4_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid4.CellEndEdit

        If DataGrid4 Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGrid4.Rows.Count) Then Exit Sub
        If IsNothing.IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("id").Value) Then Exit Sub

        PosDgv1 = DataGrid4.CurrentRow.Index

        Dim NomeCella As String
        Dim I As Integer
        NomeCella = DataGrid4.Columns(e.ColumnIndex).Name
        I = e.ColumnIndex

        ' Like with no wildcards is a whole-string match, so only the "Causale" column is saved;
        ' an edit in any other column is undone by writing SalvaValore back into the cell.
        If Not NomeCella Like "Causale" Then
            DataGrid4.Rows(PosDgv1).Cells(NomeCella).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' A Causale cleared to DBNull is also undone rather than written to the table.
        If IsDBNull(DataGrid4.Rows(PosDgv1).Cells(NomeCella).Value) Then
            DataGrid4.Rows(PosDgv1).Cells(NomeCella).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If


        If NomeCella = "Causale" Then

            Dim rs As ADODB.Recordset
            rs = rrcd1
            ' The row is located by the grid's "id" cell concatenated into the WHERE clause;
            ' NomeCella can only be "Causale" at this point.
            sql = "Select  " & NomeCella & " FROM FE_Temp" & NomePc
            sql = sql & vbCrLf & " where  id="

            sql = sql & DataGrid4.Rows(PosDgv1).Cells("id").Value
            Try
                ' The keyset cursor with pessimistic locking gives an updatable single-row
                ' recordset, so assigning Fields(0) and calling Update writes the cell value
                ' straight back to the table.
                rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                rs.Fields(0).Value = DataGrid4.Rows(PosDgv1).Cells(NomeCella).Value
                rs.Update()
            Finally
                If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
                    If rs.EditMode <> ADODB.EditModeEnum.adEditNone Then rs.CancelUpdate()
                    rs.Close()
                End If
            End Try
            rs = Nothing
        End If

        SalvaValore = ""


    End Sub

    ''' <summary>
    ''' Shows the grid's conversion or validation error text and sets ThrowException to False, so
    ''' the grid does not raise the exception.
    ''' </summary>
    Private Sub DataGrid4_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid4.DataError
        Dim st As String
        st = e.Exception.Message
        MsgBox(st)

        e.ThrowException = False

    End Sub

    Private Sub DataGrid4_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid4.KeyUp
        On Error Resume Next
        If DataGrid4 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid4.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid4.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub


    ''' <summary>
    ''' The grid reuses its editing control, so removing the handler before adding it keeps exactly
    ''' one SelectedIndexChanged subscription per combo. NomeCella here is the form-level value set
    ''' by CellEnter or CellBeginEdit.
    ''' </summary>
    Private Sub DataGrid3_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGrid3.EditingControlShowing

        If NomeCella = "BLine" Then
            Dim combo As ComboBox = DirectCast(e.Control, ComboBox)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged

                ' While an account is being chosen, the row's CBadge cell turns LightYellow when
                ' F_UsaBadge is false for the row's current IdConto, and White otherwise.
                If Not (DataGrid3.Columns("CBadge") Is Nothing) Then
                    Dim j As Integer
                    j = DataGrid3.CurrentRow.Index
                    If Not (IsNothing.IsNt(DataGrid3.Rows(j).Cells("IdConto").Value)) Then
                        Dim X As Double
                        X = DataGrid3.Rows(j).Cells("IdConto").Value

                        If Not F_UsaBadge(X) Then
                            DataGrid3.Rows(j).Cells("CBadge").Style.BackColor = Color.LightYellow
                        Else
                            DataGrid3.Rows(j).Cells("CBadge").Style.BackColor = Color.White
                        End If
                    End If

                End If
            End If
        End If

        If NomeCella = "CBadge" Then
            Dim combo As ComboBox = DirectCast(e.Control, ComboBox)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        End If

        If NomeCella = "CBTraiva" Then
            Dim combo As ComboBox = DirectCast(e.Control, ComboBox)
            If combo IsNot Nothing Then
                RemoveHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        End If


    End Sub

    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' Stores the current cell's position as text, for example "Row: 3, Column: 7", in
        ' ApriDbSede.Stringa before any check runs.
        ApriDbSede.Stringa = String.Format("Row: {0}, Column: {1}", DataGrid3.CurrentCell.RowIndex, DataGrid3.CurrentCell.ColumnIndex)

        ' Until On Error GoTo Errore is reached, failures such as a missing current row or a null
        ' SelectedValue are skipped silently.
        On Error Resume Next
        ' Display SelectedValue of the Combobox.
        Dim co As ComboBox = DirectCast(sender, ComboBox)
        If co Is Nothing Then Exit Sub

        On Error Resume Next
        Dim I As Integer
        I = DataGrid3.CurrentRow.Index
        Dim X As Double



        If Not (DataGrid3.Columns("BLine") Is Nothing) Then
            If Not (co Is Nothing) And Not (co.SelectedValue.ToString Is Nothing) Then

                ' While the combo is still being bound, SelectedValue can be a DataRowView whose
                ' ToString is its type name; those calls are ignored so no update runs with that
                ' text as an ID.
                If Not co.SelectedValue.ToString Like "System.Data.DataRowView" Then
                    If NomeCella = "BLine" Then
                        C_Conto = co.SelectedValue.ToString
                        If IsNothing.IsNt(C_Conto) Then Exit Sub
                        If Not IsNothing.IsNt(C_Conto) Then
                            On Error GoTo Errore

                            ' The five updates run in order because each lookup reads the IdConto
                            ' written before it. First the row N_riga gets the chosen account and
                            ' its project.
                            sql = "Update FE_Temp" & NomePc & " Set IdConto = " & C_Conto & " where ID = " & N_riga

                            cn.Execute(sql)


                            sql = "Update FE_Temp" & NomePc & " Set IdProgetto = (Select IdProgetto from CONTI Where idconto = FE_Temp" & NomePc & ".idconto)   where ID = " & N_riga

                            cn.Execute(sql)

                            ' The same account is then copied to every row whose AliquotaIVA
                            ' equals row N_riga's AliquotaIVAT. For example, picking account 140
                            ' on a row whose AliquotaIVAT is 22 also assigns 140 to all other rows
                            ' whose AliquotaIVA is 22.
                            sql = "Update FE_Temp" & NomePc & " Set IdConto = " & C_Conto
                            sql = sql & vbCrLf & " where AliquotaIVA = (Select AliquotaIVAT from FE_Temp" & NomePc & "  Where ID = " & N_riga & ")"

                            cn.Execute(sql)

                            ' Project and CoGe group are then refreshed from Conti for the whole
                            ' table, the project only where IdConto is greater than zero, so rows
                            ' changed by the previous statement stay consistent.
                            sql = "Update FE_Temp" & NomePc & " Set IdProgetto = (Select IdProgetto from CONTI Where idconto = FE_Temp" & NomePc & ".idconto)   where IDConto > 0 "

                            cn.Execute(sql)

                            sql = "Update FE_Temp" & NomePc & " Set IdGruppo = (Select IdGruppocoge from Conti where IDConto = FE_Temp" & NomePc & ".idconto)"
                            cn.Execute(sql)
                            If Not (DataGrid3.Columns("CBadge") Is Nothing) Then
                                If Not IsNothing.IsNt(C_Conto) And Not IsDBNull(I) Then

                                    ' An account for which F_UsaBadge is false cannot keep a
                                    ' badge, so the row's Badge is cleared and IdContattobadge set
                                    ' to 0.
                                    If Not F_UsaBadge(C_Conto) Then
                                        DataGrid3.Rows(I).Cells("CBadge").Style.BackColor = Color.LightYellow
                                        sql = "Update FE_Temp" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & N_riga
                                        cn.Execute(sql)
                                    End If

                                End If

                            End If
                        End If

                        ' For an account that uses badges, the badge column is switched on and its
                        ' combo and cells are filled; C_Conto is then reset and DataGrid1
                        ' reloaded.
                        If F_UsaBadge(C_Conto) Then
                            L_BadgeCol = True
                            AddComboBadge()
                            FillCella()

                        End If
                        C_Conto = 0

                        RidimensionaDettaglio()
                    End If
                    If NomeCella = "CBadge" Then
                        ' The selected value goes into a Double, which becomes the contact ID;
                        ' F_Badge supplies the badge text, with single quotes doubled before it is
                        ' embedded in the SQL literal.
                        X = co.SelectedValue.ToString
                        If IsNothing.IsNt(X) Then Exit Sub
                        If Not IsNothing.IsNt(X) Then
                            C_BadgeO = F_Badge(X)
                            On Error GoTo Errore

                            sql = "Update FE_Temp" & NomePc & " Set IdContattoBadge = " & X & " where ID = " & N_riga

                            cn.Execute(sql)

                            sql = "Update FE_Temp" & NomePc & " Set Badge = '" & Replace(C_BadgeO, "'", "''") & "' where ID = " & N_riga

                            cn.Execute(sql)

                        End If
                        X = 0
                        RidimensionaDettaglio()
                    End If
                End If
            End If
        End If


        If Not (DataGrid3.Columns("CBTraiva") Is Nothing) Then
            If Not (co Is Nothing) And Not (co.SelectedValue.ToString Is Nothing) Then
                If Not co.SelectedValue.ToString Like "System.Data.DataRowView" Then
                    If NomeCella = "CBTraiva" Then
                        C_Traiva = co.SelectedValue.ToString
                        If Not IsNothing.IsNt(C_Traiva) Then
                            On Error GoTo Errore

                            ' SezIva and Tipoiva have no WHERE clause, so every row of the
                            ' temporary table gets the form's current Sezionale_Iva and Tipoiva,
                            ' not only row N_riga.
                            sql = "UPDATE FE_Temp" & NomePc & " set SezIva =" & Sezionale_Iva

                            cn.Execute(sql)

                            sql = "UPDATE FE_Temp" & NomePc & " set Tipoiva =" & "'" & Replace(Tipoiva, "'", "''") & "'"
                            cn.Execute(sql)
                            sql = "Update FE_Temp" & NomePc & " Set IdTraiva = " & C_Traiva & " where ID = " & N_riga

                            cn.Execute(sql)
                            ' QuotaDeduzione and Deducibile are looked up in IvaTrattamento for
                            ' the treatment just set on row N_riga. Each lookup is followed by a
                            ' table-wide update that turns NULLs into 0.
                            sql = "Update FE_Temp" & NomePc & " Set QuotaDeduzione = "
                            sql = sql & vbCrLf & "(SELECT QuotaDetrazione From IvaTrattamento where idAutonumber =FE_Temp" & NomePc & ".IdTraiva )"
                            sql = sql & vbCrLf & "where ID = " & N_riga
                            cn.Execute(sql)
                            sql = "Update FE_Temp" & NomePc & " Set QuotaDeduzione = 0 where QuotaDeduzione is null"
                            cn.Execute(sql)

                            sql = "Update FE_Temp" & NomePc & " Set Deducibile = "
                            sql = sql & vbCrLf & "(SELECT DetrazioneIva From IvaTrattamento where idAutonumber =FE_Temp" & NomePc & ".IdTraiva )"
                            sql = sql & vbCrLf & "where ID = " & N_riga
                            cn.Execute(sql)
                            sql = "Update FE_Temp" & NomePc & " Set Deducibile = 0 where Deducibile IS NULL "
                            cn.Execute(sql)

                            ' A row with no deductible share is forced to Deducibile 0 whatever
                            ' IvaTrattamento says, so the QuotaIvaDed computation below sees
                            ' matching values.
                            sql = "Update FE_Temp" & NomePc & " Set Deducibile = 0 where QuotaDeduzione =0"
                            cn.Execute(sql)

                            ' For example, Imposta 22.00 with QuotaDeduzione 40 gives 8.80. Rows
                            ' with a zero or null share are set to 0 by the statement after.
                            sql = "Update FE_Temp" & NomePc & " Set QuotaIvaDed = "
                            sql = sql & vbCrLf & " Round(Imposta * QuotaDeduzione  /100, 2)"
                            sql = sql & vbCrLf & " where NOT (QuotaDeduzione IS NULL or QuotaDeduzione =0)"
                            cn.Execute(sql)
                            sql = "Update FE_Temp" & NomePc & " Set QuotaIvaDed = 0 where QuotaDeduzione IS NULL or QuotaDeduzione =0"
                            cn.Execute(sql)

                            ' The footer totals and grid cells are refreshed before DataGrid1 is
                            ' reloaded, so they reflect the recomputed QuotaIvaDed.
                            RidimensionaPiede()
                            FillCella()
                        End If
                        C_Traiva = 0
                        RidimensionaDettaglio()
                    End If

                End If
            End If

        End If

        On Error Resume Next
        Exit Sub
' Shows the error and saves the failing SQL through SalvaInTxtComando. Resume Next then carries on
' with the statement after the one that failed, so the remaining updates in the chain still run.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next


    End Sub

    ''' <summary>
    ''' Records the row ID, scroll position and row index. The column name goes into a local
    ''' variable here, so only CellEnter and CellBeginEdit set the form-level NomeCella.
    ''' </summary>
    Private Sub DataGrid3_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid3.CellMouseClick

        On Error Resume Next
        Dim NomeCella As String
        If IsNothing.IsNt(DataGrid3.Rows.Count) Then Exit Sub
        If IsNothing.IsNt(DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value) Then Exit Sub
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value

        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index
        NomeCella = DataGrid3.Columns(e.ColumnIndex).Name

    End Sub

    ''' <summary>
    ''' Captures the cell's value before editing begins into SalvaValore, together with N_riga and
    ''' NomeCella, which the combo handler later uses to target its updates.
    ''' </summary>
    Private Sub DataGrid3_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid3.CellBeginEdit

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
    ''' Does the same bookkeeping as CellBeginEdit each time a cell gains focus, so N_riga and
    ''' NomeCella follow the current cell even when no edit starts.
    ''' </summary>
    Private Sub DataGrid3_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid3.CellEnter

        If IsNothing.IsNt(DataGrid3.Rows.Count) Then Exit Sub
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
    ''' Unlike DataGrid4, errors in this grid are suppressed without showing any message.
    ''' </summary>
    Private Sub DataGrid3_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid3.DataError
        Dim st As String
        st = e.ToString

        e.ThrowException = False

    End Sub

    ''' <summary>
    ''' Rebuilds DataGrid1 from the temporary table: clears its columns, loads the query result into
    ''' a DataTable through cs2, binds it through a BindingSource and then formats columns by index.
    ''' </summary>
    Public Sub RidimensionaDettaglio()

        On Error Resume Next
        DataGrid1.Columns.Clear()
        On Error GoTo Errore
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
        ' Option10 only changes the order of account code and account name in the Check1 column,
        ' which is shown under the header "Budget Line".
        If Option10.Checked Then
            sql = sql & vbCrLf & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql = sql & vbCrLf & "  , C.NomeConto +' '+C.ContoReport as Check1"

        End If
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & " Left Join Conti C ON C.IdConto = F.IdConto"
        sql = sql & vbCrLf & " Left Join PROGETTI P ON P.Id = F.IdProgetto"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (NOT (F.Id IS NULL))"

        ' Rows whose taxable amount plus VAT is zero are hidden. For example, PrezzoTotale 100
        ' with QuotaIVA 22 shows Totale 122, while 0 with 0, or 100 with -100, is left out.
        sql = sql & vbCrLf & " AND NOT F.PrezzoTotale+F.QuotaIVA =0"

        sql = sql & vbCrLf & " ORDER BY F.ID"

        Apri_Cs2()

        Dim dt As New DataTable
        Dim bs As BindingSource

        Command01 = cs2.CreateCommand
        Command01.CommandText = sql
        dt.Clear()
        ' The reader is fully copied into the DataTable, so cs2 can be closed after binding
        ' without emptying the grid.
        dt.Load(Command01.ExecuteReader())
        Command01.Dispose()


        DataGrid1.InitializeLifetimeService()

        bs = New BindingSource(dt, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If Not (DataGrid1.DataSource Is Nothing) = True Then
            For Each c As DataGridViewColumn In DataGrid1.Columns

                ' Each header is wrapped in an auto-filter header cell, giving every column a
                ' filter drop-down.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)

            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        cs2.Close()
        DataGrid1.Refresh()


        FormattaDettaglio()
        On Error Resume Next
        ' The indexes below follow the SELECT list order: 0 to 4 are ID, IdProgetto, IdConto,
        ' IdContoIva and NumeroLinea, and 5 to 13 run from Descrizione to Check1. Adding or moving
        ' a selected field shifts all of this layout.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Visible = False


        ' Some widths set here are replaced by the loops below. Column 6 ends at 90 instead of 50,
        ' column 9 at 60 instead of 70, and column 10 at 70 instead of 80.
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
        ' Columns 6 to 11 (quantity, unit price, taxable amount, VAT rate, VAT and Totale) get
        ' two-decimal, thousands-separated formatting and right alignment.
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
' Any failure while building or binding the grid is skipped with Resume Next, so the form keeps
' whatever layout was reached.
Errore:
        Resume Next

    End Sub

End Class
