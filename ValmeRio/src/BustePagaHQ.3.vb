' Shows a payslip's posting lines in the DGBustaPaga grid and lets the user change a few of them.
' BPNRidimensiona queries the per-machine table TempLggBusta plus NomePc, binds the result and
' styles columns by position; BPNFormattaDatagrid then colours them and sets which can be edited.
' The click handlers open those editable cells. The double-click handler loads a row into the edit
' controls. PosDgv1 and PosStart1 are saved by the double-click and begin-edit handlers, and
' BPNRidimensiona reads them after a reload to restore the scroll position.
Imports System.ComponentModel
Imports System.Data.SqlClient
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call: the SELECT, bound table, filter headers,
    ''' widths, captions and visibility are all redone.
    ''' </summary>
    Private Sub BPNRidimensiona()
        '
        On Error GoTo Chiudi
        '
        sql += vbCrLf & " ,TempLggBusta" & NomePc & ".Ordine"
        '
        sql = " SELECT"
        ' The order of this SELECT list fixes the column indexes used below, so index 10 is Dare,
        ' 16 is NrRes and 21 onward are id and ordering fields; adding or moving a field shifts
        ' every positional width, caption, colour and read-only setting.
        sql += vbCrLf & "  B.DataFattura"
        sql += vbCrLf & " , B.DataReport"
        sql += vbCrLf & " , CD.ContoReport"
        sql += vbCrLf & " , CD.NomeConto"
        sql += vbCrLf & " , GC.BudgetItem"
        sql += vbCrLf & " , GC.Dettagli"
        sql += vbCrLf & " , B.QuotaOng"
        sql += vbCrLf & " , B.Description"
        sql += vbCrLf & " , B.Ref_Nr"
        sql += vbCrLf & " , V.Descrizione AS Val"
        sql += vbCrLf & " , B.ImportoDepositi AS Dare"
        sql += vbCrLf & " , B.ImportoPrelievi AS Avere"
        sql += vbCrLf & " , B.PercOneri"
        sql += vbCrLf & " , B.Dare AS TotD"
        sql += vbCrLf & " , B.Avere AS TotA"
        sql += vbCrLf & " , B.Differenza"
        sql += vbCrLf & " , B.NrRes"
        sql += vbCrLf & " , B.Quantita"
        sql += vbCrLf & " , B.NrPr"
        sql += vbCrLf & " , CA.ContoReport AS C_Partita"
        sql += vbCrLf & " , CA.NomeConto"
        sql += vbCrLf & " , B.IdProg"
        sql += vbCrLf & " , B.IdTipoR"
        sql += vbCrLf & " , B.Ordine"
        '
        sql += vbCrLf & " , B.IDConto"
        sql += vbCrLf & " , B.IdProgetto"
        sql += vbCrLf & " , B.IDContatto"
        sql += vbCrLf & " , B.IdProgettoRendiconto"
        sql += vbCrLf & " , B.IdValuta"
        sql += vbCrLf & " , B.idGruppo"
        sql += vbCrLf & " , B.IdSedeCompetenza"
        sql += vbCrLf & " , B.idSedeAmm"
        sql += vbCrLf & " , B.idPagamento"
        sql += vbCrLf & " , B.idTransazione"

        '
        sql += vbCrLf & " FROM    TempLggBusta" & NomePc & " B "
        ' LEFT JOINs keep a payslip line even when its account, counter-account, group or currency
        ' is missing; those display columns are then empty.
        sql += vbCrLf & " LEFT JOIN conti AS CD ON B.IDConto = CD.IdConto "
        sql += vbCrLf & " LEFT JOIN conti AS CA ON B.IDContoCp = CA.IdConto "
        sql += vbCrLf & " LEFT JOIN GruppiCoge AS GC ON B.idGruppo = GC.IdGruppo "
        sql += vbCrLf & " LEFT JOIN valute AS V ON B.IdValuta = V.Id"
        '
        sql += vbCrLf & " ORDER BY "
        sql += vbCrLf & " B.Ordine"
        sql += vbCrLf & " , B.IdProg"
        sql += vbCrLf & " , B.IdTipoR"
        '

        Apri_Cs2()
        Dim tabella As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = sql
        ' Keeps the exact query text after it is assigned to the command.
        StringaExportDGBustaPaga = Command02.CommandText
        tabella.Clear()
        tabella.Load(Command02.ExecuteReader())
        Command02.Dispose()

        DGBustaPaga.InitializeLifetimeService()

        ' The BindingSource wraps the loaded DataTable, so edits in the grid change that in-memory
        ' table.
        Dim bdataGRID2 As New BindingSource(tabella, Nothing)  ' l'oggetto vista x collegare db con grid

        DGBustaPaga.ReadOnly = False
        DGBustaPaga.DataSource = bdataGRID2   ' applico la vista al datagrid

        ' questo serve ad aggiungere i pulsantini ai campi della dgv (filtro)
        If Not DGBustaPaga.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DGBustaPaga.Columns
                ' Wraps each existing header cell in an auto-filter header cell, which gives every
                ' column its filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next column


        End If
        '
        DGBustaPaga.RowTemplate.Height = 19
        '
        Cs_close(cs2, Command02)
        '
        DGBustaPaga.Refresh()

        ' Colours and read-only flags are set here, after binding, because the columns only exist
        ' once the DataSource is set.
        BPNFormattaDatagrid()
        ' ---------------------
        On Error Resume Next
        For i = 0 To DGBustaPaga.Columns.Count - 1
            '
        Next
        '
        DGBustaPaga.Columns(0).Width = 70
        DGBustaPaga.Columns(1).Width = 70
        DGBustaPaga.Columns(2).Width = 70
        DGBustaPaga.Columns(3).Width = 180
        DGBustaPaga.Columns(4).Width = 70
        DGBustaPaga.Columns(5).Width = 180
        DGBustaPaga.Columns(6).Width = 50
        DGBustaPaga.Columns(7).Width = 250
        DGBustaPaga.Columns(8).Width = 100
        DGBustaPaga.Columns(9).Width = 50
        DGBustaPaga.Columns(16).Width = 70
        DGBustaPaga.Columns(17).Width = 70
        DGBustaPaga.Columns(18).Width = 70
        DGBustaPaga.Columns(19).Width = 70
        DGBustaPaga.Columns(20).Width = 150

        '
        For i = 21 To DGBustaPaga.Columns.Count - 1
            DGBustaPaga.Columns(i).Visible = False
        Next
        '
        For i = 13 To 15
            ' Tot.Dare, Tot.Avere and Diff. are hidden even though they get captions and formats
            ' below.
            DGBustaPaga.Columns(i).Visible = False
        Next
        '
        DGBustaPaga.Columns(0).HeaderText = "DataBusta"
        DGBustaPaga.Columns(1).HeaderText = "Data Report"
        DGBustaPaga.Columns(2).HeaderText = "Debito"
        DGBustaPaga.Columns(3).HeaderText = "Debito"
        DGBustaPaga.Columns(4).HeaderText = "PdC"
        DGBustaPaga.Columns(5).HeaderText = "PdC Bilancio CEE"
        DGBustaPaga.Columns(6).HeaderText = "Quota Ong"
        DGBustaPaga.Columns(7).HeaderText = "Descrizione"
        DGBustaPaga.Columns(8).HeaderText = "Ref. Nr."
        DGBustaPaga.Columns(9).HeaderText = "Val."
        '
        DGBustaPaga.Columns(10).HeaderText = "Dare"
        DGBustaPaga.Columns(11).HeaderText = "Avere"
        DGBustaPaga.Columns(12).HeaderText = "Per.Oneri"
        DGBustaPaga.Columns(13).HeaderText = "Tot.Dare"
        DGBustaPaga.Columns(14).HeaderText = "Tot.Avere"
        DGBustaPaga.Columns(15).HeaderText = "Diff."
        '
        DGBustaPaga.Columns(16).HeaderText = "Nr Ris"
        DGBustaPaga.Columns(17).HeaderText = "Quantità"
        DGBustaPaga.Columns(18).HeaderText = "Nr.Pr."
        DGBustaPaga.Columns(19).HeaderText = "C/Partita"
        DGBustaPaga.Columns(20).HeaderText = "C/Partita"

        For i = 10 To 11
            ' Amounts show with thousands separators and two decimals, so 1234.5 appears as
            ' 1,234.50.
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 90
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 12 To 12
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 50
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 13 To 13
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 50
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 14 To 15
            DGBustaPaga.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGBustaPaga.Columns(i).Width = 90
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 16 To 18
            DGBustaPaga.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        DGBustaPaga.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


        '
        If V_vellalor = True Then
            DGBustaPaga.Columns("NrRes").Visible = False ' sarà il nr commessa
            DGBustaPaga.Columns("Quantita").Visible = False ' sarà il nr rendiconto
        End If
        '
        On Error Resume Next
        ' Unless IsNt reports PosDgv1 as unset, scrolls back to the first visible row saved before
        ' the edit, then clears the selection on that row, row 0 and the edited row so nothing
        ' shows as highlighted.
        If Not IsNt(PosDgv1) Then
            '
            DGBustaPaga.FirstDisplayedScrollingRowIndex = PosStart1
            DGBustaPaga.Rows(DGBustaPaga.FirstDisplayedScrollingRowIndex).Selected = False
            DGBustaPaga.Rows(0).Selected = False
            DGBustaPaga.Rows(PosDgv1).Selected = False
        End If
        '
        Exit Sub
Chiudi:
        ' Any error in the method jumps to Chiudi and continues at the statement after the one
        ' that failed.
        Resume Next
    End Sub
    ''' <summary>
    ''' Light yellow marks locked columns and white marks the ones the user may type in: Ref_Nr (8),
    ''' Dare and Avere (10 to 11), NrRes, Quantita and NrPr (16 to 18), matching the read-only flags
    ''' below.
    ''' </summary>
    Private Sub BPNFormattaDatagrid()
        On Error Resume Next
        With DGBustaPaga
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 8 To 8
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 10 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 16 To 18
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With
        '
        DGBustaPaga.ReadOnly = False
        With DGBustaPaga
            '
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next i
            For i = 2 To 7
                .Columns(i).ReadOnly = True
            Next i
            For i = 8 To 8
                .Columns(i).ReadOnly = False
            Next i
            'Val
            For i = 9 To 9
                .Columns(i).ReadOnly = True
            Next i
            'DARE AVERE
            For i = 10 To 11
                .Columns(i).ReadOnly = False
            Next i
            For i = 12 To 15
                .Columns(i).ReadOnly = True
            Next i

            for i = 16 To 18
                .Columns(i).readonly =false
            next i

            ' Locks the hidden id fields, which the double-click and begin-edit handlers read as
            ' row keys.
            For i = 21 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next i
        End With
    End Sub
    ''' <summary>
    ''' A single click on an editable column starts editing at once, with the cell text selected,
    ''' instead of needing a second click.
    ''' </summary>
    Private Sub DGBustaPaga_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGBustaPaga.CellMouseClick
        On Error Resume Next
        If DGBustaPaga Is Nothing Then Exit Sub
        ' Leaves when IsNt reports the row count as unset.
        If IsNt(DGBustaPaga.Rows.Count) Then Exit Sub
        '
        Select Case DGBustaPaga.Columns(e.ColumnIndex).Name
            Case "Description"
            Case "Ref_Nr"
                DGBustaPaga.BeginEdit(True)
            Case "Dare"
                sql += vbCrLf & " , B.ImportoDepositi AS Dare"
                DGBustaPaga.BeginEdit(True)
            Case "Avere"
                sql += vbCrLf & " , B.ImportoPrelievi AS Avere"
                DGBustaPaga.BeginEdit(True)
            Case "NrRes"
                DGBustaPaga.BeginEdit(True)
            Case "Quantita"
                DGBustaPaga.BeginEdit(True)
            Case "NrPr"
                DGBustaPaga.BeginEdit(True)
            Case "Definito"
                ' A click in the Definito column goes to ControllaCheckCell, and the whole grid is
                ' then reloaded from the table.
                Dim cont As Integer = ControllaCheckCell(DGBustaPaga, e.ColumnIndex)
                On Error Resume Next
                BPNRidimensiona()
        End Select
    End Sub
    ''' <summary>
    ''' Loads the double-clicked row into the edit controls, so its budget item or creditor can be
    ''' changed.
    ''' </summary>
    Private Sub DGBustaPaga_DoubleClick(sender As Object, e As EventArgs) Handles DGBustaPaga.DoubleClick
        If DGBustaPaga.CurrentRow Is Nothing Then Exit Sub
        PosDgv1 = 0
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        ' Stores the row and scroll position, which BPNRidimensiona uses to return to this row
        ' after the reload.
        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        '
        C_riga = 0
        '

        If Not DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 1 And Not DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 9 Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento e le righe non standard !!!")
            Exit Sub
        End If
        ' A row with no idTransazione is not loaded.
        If IsNt(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) = True Then Exit Sub
        CheckFC.CheckState = CheckState.Unchecked
        ' Ordine 9 rows are the non-standard lines: CheckFC is ticked and their description and
        ' creditor are filled in; Ordine 1 rows leave CheckFC clear and load only the budget item.
        If DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 9 Then
            CheckFC.CheckState = CheckState.Checked
            Descrizione.Text = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Description").Value
            C_Creditore = CDbl(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idContatto").Value)
            DcCreditore.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Creditore)
        End If

        ' C_riga holds the idTransazione of the row now loaded into the controls.
        C_riga = DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value
        '
        BPNCaricaDcBitem()
        ' The budget item list is filled first, then its text is set to the name and report code
        ' of the row's current account.
        C_Conto = CDbl(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idConto").Value)
        BPNDCBItem.Text = CaricaValore("Conti", "Nomeconto+' ' +ContoReport", "IdConto", C_Conto)
        BPNDCBItem.Focus()
    End Sub
    ''' <summary>
    ''' Runs before every cell edit, saving the scroll and row position for the next reload.
    ''' </summary>
    Private Sub DGBustaPaga_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DGBustaPaga.CellBeginEdit
        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        '
        '
        If IsNt(DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("idTransazione").Value) = True Then Exit Sub
        Dim nomeCampo As String = DGBustaPaga.Columns(e.ColumnIndex).Name
        On Error Resume Next
        ' Keeps the cell's value from before the edit in SalvaValore, looked up through the edited
        ' column's name.
        SalvaValore = DGBustaPaga.Rows(PosDgv1).Cells(nomeCampo).Value


    End Sub
End Class
