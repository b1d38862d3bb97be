' Lets the user assign accounts to a fixed set of rows in TabellaContiUtili: IDs 18–19 and 26–29.
' The grid lists those rows. A double-click copies a row's ID, description and current account
' into the form fields. The combo box then picks a new account: F8 loads the full filtered list,
' F9 loads only matches for the typed text, and Delete clears the choice. Command8 writes the
' account and its linked value back through an ADODB recordset, clears C_Riga and C_Conto, and
' reloads the grid, so every save needs a fresh double-click first.
Imports System.Data.SqlClient

Public Class SitgenDC
    ''' <summary>
    ''' IdConto of the chosen account. It is filled from the grid row or from a combo selection, and
    ''' saved by Command8_Click.
    ''' </summary>
    Private C_Conto As Double
    ''' <summary>
    ''' ID of the TabellaContiUtili row being edited. It is set only by a grid double-click and
    ''' reset to 0 after each save.
    ''' </summary>
    Private C_Riga As Integer
    Dim Command02 As New SqlCommand
    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick

        ' Cells(0) is the ID column, because T.ID is the first column of the grid query. A row
        ' whose ID IsNt reports as empty is ignored.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) = True Then
            Exit Sub
        End If
        C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
        C_Conto = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        ' From here on, a failed cell read or lookup is skipped and the default just set stays.
        ' For example, a DBNull idconto cannot go into the Double, so C_Conto stays 0.
        On Error Resume Next
        descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
        ' The idconto column is hidden by Ridimensiona_TabDC but still holds its value, so it can
        ' be read by name.
        C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        DCBItem1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", C_Conto)
        DCBItem1.Focus()

    End Sub
    Private Sub DCBitem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selects all the text on entry, so typing replaces the shown account name instead of
            ' adding to it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DCBItem1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCBItem1.KeyPress

        ' Codes 13 and 9 are Enter and Tab. They move focus to the save button only when IsNt
        ' reports a value in C_Conto.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Conto) = False Then
                Me.Command8.Focus()
            End If
        End If
    End Sub
    Private Sub DCBItem1_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem1.KeyUp

        ' Only Delete without Shift clears the selection. Shift+Delete leaves both C_Conto and the
        ' text as they are.
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            C_Conto = 0
            DCBItem1.Text = ""
        End If

        ' Key value 120 is F9. It reloads the list with only the accounts whose report code or
        ' name contains the typed text.
        If e.KeyValue = 120 Then
            If IsNt(DCBItem1.Text) = False Then
                sql = "SELECT     P.IdConto"
                sql = sql & vbNewLine & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbNewLine & " FROM        conti AS P "
                sql = sql & vbNewLine & " where  "
                sql = sql & vbNewLine & " (IdProgetto = 10000001)"
                sql = sql & vbNewLine & " and NOT (ContoReport like '%.0'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.00'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.000'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.0000')"
                sql = sql & vbNewLine & " and NOT ("
                sql = sql & vbNewLine & " P.IDConto =  " & F_ContoInvii()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfers()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoCreditiDonor()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoProventiDonor()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoInviiDaloco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoInviiTraloco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoIntroiti()
                sql = sql & vbNewLine & " ) "
                sql = sql & vbNewLine & " and ("
                ' Quotes in the typed text are doubled, so a name with an apostrophe stays inside
                ' the LIKE string literal.
                sql = sql & vbNewLine & " ContoReport like '%" & Replace(Me.DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbNewLine & " OR NomeConto like '%" & Replace(Me.DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbNewLine & " )"
                sql = sql & vbNewLine & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql = sql & vbNewLine & " order by P.NomeConto + ' ' + P.Contoreport"
                CaricaValoriControlli.CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            End If
            ' The text is cleared whether or not the list was reloaded, so the dropdown shows no
            ' half-typed filter.
            DCBItem1.Text = ""
        Else
            ' Key value 119 is F8. It reloads the same account list with no text filter, sorted by
            ' name plus report code.
            If e.KeyValue = 119 Then

                sql = "SELECT     P.IdConto"
                sql = sql & vbNewLine & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbNewLine & " FROM        conti AS P "
                sql = sql & vbNewLine & " where  "
                sql = sql & vbNewLine & " (IdProgetto = 10000001)"
                sql = sql & vbNewLine & " and NOT (ContoReport like '%.0'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.00'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.000'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.0000')"
                sql = sql & vbNewLine & " and NOT ("
                sql = sql & vbNewLine & " P.IDConto =  " & F_ContoInvii()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfers()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoCreditiDonor()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoProventiDonor()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoInviiDaloco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoInviiTraloco()
                sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoIntroiti()
                sql = sql & vbNewLine & " ) "
                sql = sql & vbNewLine & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql = sql & vbNewLine & " order by  P.NomeConto + ' ' + P.Contoreport"
                CaricaValoriControlli.CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
                DCBItem1.Text = ""
            Else

            End If

        End If

    End Sub
    Private Sub DCBItem1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem1.SelectionChangeCommitted
        ' Without a selected item there is no IdConto to store, so C_Conto keeps its previous
        ' value.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        ' SelectedValue is the IdConto value member that CaricaCB bound. The shown text is reset
        ' to the item's display name.
        C_Conto = DCBItem1.SelectedValue
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Me.Command8.Focus()
    End Sub
    Private Sub SitgenDC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The labels are translated before any data loads.
        TraduciFormSitgenDC()

        ' This suffix builds the patterns '%.0', '%.00', '%.000' and '%.0000' in the filter below.
        Dim Tosearch As String = ".0"
        sql = "SELECT     P.IdConto"
        sql = sql & vbNewLine & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbNewLine & " FROM        conti AS P "
        sql = sql & vbNewLine & " where  "
        sql = sql & vbNewLine & " (IdProgetto = 10000001)"
        ' Excludes report codes ending in .0, .00, .000 and .0000, as the F8 and F9 lists do.
        sql = sql & vbNewLine & " and  not  (contoreport  Like '%" & Tosearch & "' OR contoreport Like '%" & Tosearch & "0' OR contoreport Like '%" & Tosearch & "00' OR contoreport Like '%" & Tosearch & "000')"
        sql = sql & vbNewLine & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
        sql = sql & vbNewLine & " and NOT ("
        sql = sql & vbNewLine & " P.IDConto =  " & F_ContoInvii()
        sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfers()
        sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbNewLine & " OR P.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbNewLine & " OR P.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbNewLine & " ) "
        ' Sorts by the NomeConto alias, which is name plus report code. The F8 and F9 lists sort
        ' by the same expression.
        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"

        ' The combo is filled before the grid, so it already holds the full list when a row is
        ' first double-clicked.
        CaricaValoriControlli.CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")
        Ridimensiona_TabDC()
    End Sub
    Private Sub Ridimensiona_TabDC()
        ' Reads the editable rows along with the account name, project type and number, and the
        ' linked group. The left joins keep a row even when its account, project or group is
        ' missing.
        sql = "SELECT "
        sql = sql & vbNewLine & "T.ID as ID"
        sql = sql & vbNewLine & ", T.Description"
        sql = sql & vbNewLine & ", C.NomeConto"
        sql = sql & vbNewLine & ", P.Type"
        sql = sql & vbNewLine & ", P.Number"
        sql = sql & vbNewLine & ", T.idconto"
        sql = sql & vbNewLine & ", T.idconto1"
        sql = sql & vbNewLine & ", gruppicoge.idgruppo"
        sql = sql & vbNewLine & ", gruppicoge.dettagli "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " TabellaContiUtili AS T "
        sql = sql & vbNewLine & " left JOIN progetti as P ON T.IdProgetto = P.ID"
        sql = sql & vbNewLine & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql = sql & vbNewLine & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        sql = sql & vbNewLine & " WHERE T.Id between 26 and 29"
        sql = sql & vbNewLine & " OR T.Id between 18 and 19"
        sql = sql & vbNewLine & " order by T.Id"
        Apri_Cs3()
        'Richiama i campi per la prossima tabella di input
        Dim dt As New DataTable
        ' The DataTable is fully loaded from the reader before Cs_close runs, so the grid keeps
        ' its data after the connection closes.
        Command02 = cs3.CreateCommand
        Command02.CommandText = sql
        dt.Clear()
        dt.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim DS2 As New BindingSource(dt, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = DS2

        If Not DataGrid2.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell, so the user can filter the
                ' grid by column values.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs3, Command02)

        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True

        ' Column setup below runs with errors ignored, so a missing column index is skipped
        ' instead of stopping the load.
        On Error Resume Next

        DataGrid2.Columns(0).Visible = False

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i


        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 180

        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 270

        ' Only Description and NomeConto stay visible. Every column from index 3 on (Type, Number,
        ' idconto, idconto1, idgruppo, dettagli) is hidden.
        For i = 1 To 2
            DataGrid2.Columns(i).Visible = True
        Next i

        For i = 3 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next i
    End Sub
    
    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        Cursor = Cursors.WaitCursor

        ' Returns early, restoring the cursor, when IsNt reports true for C_Riga.
        If IsNt(C_Riga) Then
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' Any failure from here jumps to ErrSalva, which undoes the open recordset before the
        ' error is rethrown.
        On Error GoTo ErrSalva
        ' A keyset cursor with pessimistic locking opens the single row whose ID is C_Riga, for
        ' in-place editing.
        rrcd1.Open("Select * from tabellacontiutili where id = " & C_Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Fields("idconto").Value = C_Conto
        ' idconto1 is computed from the idconto value just written, so this line must follow the
        ' assignment above.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Update()
        rrcd1.Close()

        ' C_Riga is cleared, so saving again needs a new double-click on a row.
        C_Riga = 0
        C_Conto = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        ' The grid reloads so it shows the account name that was just saved.
        Ridimensiona_TabDC()
        ' Gestione errori
        On Error Resume Next
        Cursor = Cursors.Default
        Exit Sub

ErrSalva:
        ' The exception is captured before cleanup, because the ADODB calls below could replace
        ' Err.
        Dim ErrSalvaEx As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            ' An edit still pending is cancelled before closing, so the recordset does not try to
            ' write a partial change.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Cursor = Cursors.Default
        ' Rethrows the original error to the caller after the recordset is closed and the cursor
        ' restored.
        Throw ErrSalvaEx

    End Sub

    Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub
    Private Sub SitgenDC_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Back_Form runs on every close, whether it comes from CommandClose or any other path.
        Back_Form()
    End Sub

    Private Sub TraduciFormSitgenDC()
        ' la traduzione della form e' fatta qui senza usare il modulo 
        'Gestione errori
        On Error Resume Next
        'EN,FR,PO,ES,IT
        Select Case Id_LinguaClient
            ' Each case sets both labels and exits. Any other language code, including IT, falls
            ' to Case Else, which uses an Italian description with the English "Budget Item".
            Case "EN"
                Label5.Text = "Description"
                Label6.Text = "Budget Item"
                Exit Sub
            Case "ES"
                Label5.Text = "Descripción"
                Label6.Text = "Artículos presupuestarios"
                Exit Sub
            Case "PO"
                Label5.Text = "Descrição"
                Label6.Text = "Itens de orçamento"
                Exit Sub
            Case "FR"
                Label5.Text = "Description"
                Label6.Text = "Postes budgétaires"
                Exit Sub
            Case Else
                Label5.Text = "Descrizione"
                Label6.Text = "Budget Item"
                Exit Sub
        End Select
    End Sub
End Class
