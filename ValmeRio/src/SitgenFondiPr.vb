' Lets the user assign an account from the conti table to each row of
' TabellaContiUtiliTransfersHq. On load the form translates its labels, fills the DCBItem1 combo
' with selectable accounts and fills DataGrid2 through Ridimensiona_TabDC. Double-clicking a grid
' row sets the row ID (C_Riga) and its current account (C_Conto). Picking in the combo changes the
' account, and F8 and F9 reload the combo's list. Command8 writes the account and its derived
' linked value back through an ADODB recordset, clears both fields and reloads the grid, so C_Riga
' and C_Conto are the state shared between these handlers.
Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports ADODB
Public Class SitgenFondiPr
    ''' <summary>
    ''' Account to save for the selected row; 0 means none. It is set by the grid double-click or a
    ''' combo pick, and cleared by Delete and after a save.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' ID of the table row being edited; only the grid double-click sets it, and a save resets it
    ''' to 0.
    ''' </summary>
    Dim C_Riga As Integer
    Dim Command02 As New SqlCommand

    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        ' A row whose first cell IsNt is ignored, so the previous selection stays as it was.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then Exit Sub
        C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
        ' From here errors are ignored, so a null idconto (C_Conto stays 0) or a failed lookup
        ' leaves the fields partly filled instead of raising.
        C_Conto = 0
        On Error Resume Next
        descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
        C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
        DCBItem1.Focus()
    End Sub

    Private Sub DCBitem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selecting all the text lets typing replace it, which is how the F9 search text is
            ' entered.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCBItem1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        ' Enter (13) or Tab (9) moves focus to the save button once an account is held.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Conto) Then
                Command8.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp
        ' Delete without Shift clears both the account and the text, so a save right after stores
        ' 0 as idconto.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Conto = 0
            DCBItem1.Text = ""
        End If
        ' F9 narrows the list to accounts whose report code or name contains the typed text.
        ' Quotes are doubled, so d'a is matched as 'd''a' inside the literal.
        If e.KeyValue = Keys.F9 Then
            If Not IsNt(DCBItem1.Text) Then

                sql = "SELECT     P.IdConto"
                sql &= vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql &= vbCrLf & " FROM        conti AS P "
                sql &= vbCrLf & " where  "
                sql &= vbCrLf & " (IdProgetto = 10000001)"
                ' Report codes ending in .0 to .0000, the F_ContoPartners account and any account
                ' listed in tipoanagrafica are all left out of the list.
                sql &= vbCrLf & " and NOT (ContoReport like '%.0'"
                sql &= vbCrLf & "  OR ContoReport like '%.00'"
                sql &= vbCrLf & "  OR ContoReport like '%.000'"
                sql &= vbCrLf & "  OR ContoReport like '%.0000')"
                sql &= vbCrLf & " and NOT ("
                sql &= vbCrLf & " P.IDConto =  " & F_ContoPartners()
                sql &= vbCrLf & " ) "
                sql &= vbCrLf & " and ("
                sql &= vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql &= vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql &= vbCrLf & " )"

                sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

                sql &= vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            End If
            ' The box is emptied after each lookup so the user picks from the reloaded list.
            DCBItem1.Text = ""
        Else
            ' F8 reloads the full list under the same exclusions, with no text match.
            If e.KeyValue = Keys.F8 Then

                sql = "SELECT     P.IdConto"
                sql &= vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql &= vbCrLf & " FROM        conti AS P "
                sql &= vbCrLf & " where  "
                sql &= vbCrLf & " (IdProgetto = 10000001)"
                sql &= vbCrLf & " and NOT (ContoReport like '%.0'"
                sql &= vbCrLf & "  OR ContoReport like '%.00'"
                sql &= vbCrLf & "  OR ContoReport like '%.000'"
                sql &= vbCrLf & "  OR ContoReport like '%.0000')"
                sql &= vbCrLf & " and NOT ("
                sql &= vbCrLf & " P.IDConto =  " & F_ContoPartners()
                sql &= vbCrLf & " ) "

                sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

                sql &= vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
                DCBItem1.Text = ""
            Else
            End If
        End If
    End Sub

    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted

        ' With no item picked the guard keeps C_Conto unchanged.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DCBItem1.SelectedValue()
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Command8.Focus()

    End Sub

    Private Sub SitgenDC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormSitgenFondiPr()
        ' ".0" plus one, two or three appended zeros gives the four endings that are excluded.
        Dim FiltroCB As String = ".0"
        sql = "SELECT     P.IdConto"
        sql &= vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql &= vbCrLf & " FROM        conti AS P "
        sql &= vbCrLf & " where  "
        sql &= vbCrLf & " (IdProgetto = 10000001)"
        sql &= vbCrLf & " and NOT ("
        sql &= vbCrLf & " P.IDConto =  " & F_ContoPartners()
        sql &= vbCrLf & " ) "
        ' This matches endings ".0" to ".0000", as the F8 and F9 lists do.
        sql &= vbCrLf & " and  not  (contoreport  Like '%" & FiltroCB & "' OR contoreport Like '%" & FiltroCB & "0' OR contoreport Like '%" & FiltroCB & "00' OR contoreport Like '%" & FiltroCB & "000')"
        sql &= vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
        ' ORDER BY is added without a line break; the leading spaces keep the SQL valid.
        sql &= " ORDER BY "
        sql &= " NomeConto"
        CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")
        Ridimensiona_TabDC()
    End Sub

    ''' <summary>
    ''' Reloads the grid with left joins, so a row with no account or no group still appears, with
    ''' empty fields. The row with Id 27 is excluded, and rows are sorted by description.
    ''' </summary>
    Private Sub Ridimensiona_TabDC()

        sql = "SELECT "
        sql &= vbCrLf & "T.ID as ID"
        sql &= vbCrLf & ", T.Description"
        sql &= vbCrLf & ", C.NomeConto"
        sql &= vbCrLf & ", T.idconto"
        sql &= vbCrLf & ", T.idconto1"
        sql &= vbCrLf & ", gruppicoge.idgruppo"
        sql &= vbCrLf & ", gruppicoge.dettagli "
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " TabellaContiUtiliTransfersHq AS T "
        sql &= vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql &= vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        sql &= vbCrLf & " WHERE NOT (T.Id=27 )"
        sql &= vbCrLf & " order by T.Description"

        Apri_Cs3()
        Dim dt As New DataTable
        ' The reader is fully loaded into the DataTable before Cs_close, so the grid does not
        ' depend on the connection staying open.
        Command02 = cs3.CreateCommand
        Command02.CommandText = sql
        dt.Clear()
        dt.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource
        bs.DataSource = dt
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs
        If DataGrid2.DataSource Is Nothing = False Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell, so the user can filter the
                ' bound rows by column.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs3, Command02)
        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True
        ' From here errors are ignored, so column settings that do not apply cannot raise.
        On Error Resume Next
        DataGrid2.Columns.Item(0).Visible = False
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns.Item(i).ReadOnly = True
        Next i
        DataGrid2.Columns.Item(0).Visible = False
        DataGrid2.Columns.Item(1).HeaderText = "Descrizione"
        DataGrid2.Columns.Item(1).Width = 250
        DataGrid2.Columns.Item(2).HeaderText = "Conto"
        DataGrid2.Columns.Item(2).Width = 250
        ' Only Description and NomeConto are shown. ID and the account columns stay hidden but are
        ' still read by name on double-click.
        For i = 1 To 2
            DataGrid2.Columns.Item(i).Visible = True
        Next

        For i = 3 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns.Item(i).Visible = False
        Next i

    End Sub

    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        Me.Cursor = Cursors.WaitCursor
        On Error GoTo Ripristina
        ' Nothing is saved until a row has been double-clicked.
        If IsNt(C_Riga) Then Me.Cursor = Cursors.Default : Exit Sub
        ' The row is opened with a keyset cursor and a pessimistic lock. rrcd1 and cn are shared,
        ' so rrcd1 must be closed again on every path.
        rrcd1.Open("Select * from TabellaContiUtiliTransfersHq where id = " & C_Riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        rrcd1.Fields("idconto").Value = C_Conto
        ' idconto1 is derived from the new account by Conto_Collegato, and the grid joins
        ' gruppicoge on this value.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

        rrcd1.Update()
        rrcd1.Close()

        ' Clearing the state and reloading makes the grid show the new account name and forces a
        ' new double-click before the next save.
        C_Conto = 0
        C_Riga = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        Ridimensiona_TabDC()
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub
' Restores the cursor, cancels any pending edit and closes rrcd1 so it can be reopened, then
' rethrows the original exception to the caller.
Ripristina:
        Me.Cursor = Cursors.Default
        Dim ErrSalvataggio As Exception = Err.GetException()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Throw ErrSalvataggio
    End Sub

    Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub

    Private Sub SitgenDC_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Back_Form runs however the form is closed, including through CommandClose.
        Back_Form()
    End Sub

    Private Sub TraduciFormSitgenFondiPr()
        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR falls back to the Italian description
        ' label with the English budget label.
        Select Case Id_LinguaClient

            Case "EN"
                Label5.Text = "Description"
                Label6.Text = "Budget Item"

            Case "ES"
                Label5.Text = "Descripción"
                Label6.Text = "Artículos presupuestarios"

            Case "PO"
                Label5.Text = "Descrição"
                Label6.Text = "Itens de orçamento"

            Case "FR"
                Label5.Text = "Description"
                Label6.Text = "Postes budgétaires"

            Case Else
                Label5.Text = "Descrizione"
                Label6.Text = "Budget Item"

        End Select

    End Sub

End Class
