' Lets the user pick which account is linked to each of the rows of TabellaContiUtili with Id 1 to
' 7. On load, the account combo and the grid are filled. A double-click on a grid row puts that
' row's ID in C_Riga and its account in C_Conto. The combo's keys, or a pick from its list, then
' change C_Conto. Command8 writes C_Conto back to the row, clears both fields and reloads the
' grid.
Option Strict Off
Option Explicit On
Imports System
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports ADODB

Public Class SitgenChiusureBil
    ''' <summary>
    ''' Id of the chosen account. Set from the grid, from a combo pick, or cleared to 0 by Delete,
    ''' and written to idconto on save.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' ID of the TabellaContiUtili row being edited, set by a grid double-click and reset to 0
    ''' after a save.
    ''' </summary>
    Dim C_Riga As Integer
    Dim Command02 As New SqlClient.SqlCommand

    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        ' Cells(0) is the ID column, so rows with no ID are ignored.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then
            C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
            ' From here on, errors are skipped. If a row has no linked account, reading idconto
            ' can fail, and then C_Conto stays 0.
            C_Conto = 0
            On Error Resume Next

            descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
            C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value

            ' Shows the account name looked up by id rather than the grid's NomeConto. The typed
            ' text and C_Conto start out in step.
            DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
            DCBItem1.Focus()
        End If

    End Sub

    Private Sub DCBitem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selects all the text so that typing replaces the current account name instead of
            ' adding to it.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCBItem1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        ' Enter (13) or Tab (9) moves focus to the save button, but only once an account id is
        ' held.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Conto) Then
                Command8.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp

        ' Delete without Shift unlinks the account: the saved idconto becomes 0.
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            C_Conto = 0
            DCBItem1.Text = ""
        End If


        ' F9 (KeyValue 120) reloads the list with only the accounts whose ContoReport or NomeConto
        ' contains the typed text. F8 (119) reloads it with no text filter.
        If (e.KeyValue = 120) Then

            If Not IsNt(DCBItem1.Text) Then

                ' Doubling single quotes keeps the typed text inside the SQL string literal. For
                ' example, O'Neil becomes O''Neil.
                Dim Filtro As String = Replace(DCBItem1.Text, "'", "''")

                sql = "SELECT     P.IdConto"
                sql = sql & vbNewLine & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbNewLine & " FROM        conti AS P "
                sql = sql & vbNewLine & " where  "
                sql = sql & vbNewLine & " (IdProgetto = 10000001)"
                ' Leaves out summary codes ending in .0 to .0000. For example, "4.00" is dropped
                ' and "4.10" is kept. Accounts listed in tipoanagrafica are also left out.
                sql = sql & vbNewLine & " and NOT (ContoReport like '%.0'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.00'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.000'"
                sql = sql & vbNewLine & "  OR ContoReport like '%.0000')"
                sql = sql & vbNewLine & " and ("
                sql = sql & vbNewLine & " ContoReport like '%" & Filtro & "%'"
                sql = sql & vbNewLine & " OR NomeConto like '%" & Filtro & "%'"
                sql = sql & vbNewLine & " )"

                sql = sql & vbNewLine & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql = sql & vbNewLine & " order by P.NomeConto + ' ' + P.Contoreport"

                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")

            End If
            ' The text is cleared after the list reloads, so the user picks from the new list
            ' instead of keeping the filter text.
            DCBItem1.Text = ""


        ElseIf e.KeyValue = 119 Then
            sql = "SELECT     P.IdConto"
            sql = sql & vbNewLine & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
            sql = sql & vbNewLine & " FROM        conti AS P "
            sql = sql & vbNewLine & " where  "
            sql = sql & vbNewLine & " (IdProgetto = 10000001)"
            sql = sql & vbNewLine & " and NOT (ContoReport like '%.0'"
            sql = sql & vbNewLine & "  OR ContoReport like '%.00'"
            sql = sql & vbNewLine & "  OR ContoReport like '%.000'"
            sql = sql & vbNewLine & "  OR ContoReport like '%.0000')"

            sql = sql & vbNewLine & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

            sql = sql & vbNewLine & " order by  P.NomeConto + ' ' + P.Contoreport"

            CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            DCBItem1.Text = ""

        Else

        End If




    End Sub

    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
        If Not DCBItem1.SelectedValue Is Nothing Then
            ' SelectedValue holds the IdConto column passed to CaricaCB, not the shown name.
            C_Conto = DCBItem1.SelectedValue
            DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
            Command8.Focus()
        End If
    End Sub


    Private Sub SitgenDC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormSitgenChiusureBil()


        ' With ".0" the four LIKE patterns become '%.0', '%.00', '%.000' and '%.0000'. This
        ' matches the filter used by the combo's F8/F9 reloads.
        Dim Conto As String = ".0"

        sql = "SELECT     P.IdConto"
        sql = sql & vbNewLine & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbNewLine & " FROM        conti AS P "
        sql = sql & vbNewLine & " where  "
        sql = sql & vbNewLine & " (IdProgetto = 10000001)"
        sql = sql & vbNewLine & " and  not  (contoreport  Like '%" & Conto & "' OR contoreport Like '%" & Conto & "0' OR contoreport Like '%" & Conto & "00' OR contoreport Like '%" & Conto & "000')"
        sql = sql & vbNewLine & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"
        CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")

        ' The grid is filled after the combo so that a double-click can find the account name.
        Ridimensiona_TabDC()

    End Sub

    Private Sub Ridimensiona_TabDC()


        sql = "SELECT "
        sql = sql & vbNewLine & "T.ID as ID"
        sql = sql & vbNewLine & ", T.Description"
        sql = sql & vbNewLine & ", C.NomeConto"
        sql = sql & vbNewLine & ", T.idconto"
        sql = sql & vbNewLine & ", T.idconto1"
        sql = sql & vbNewLine & ", gruppicoge.idgruppo"
        sql = sql & vbNewLine & ", gruppicoge.dettagli "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " TabellaContiUtili AS T "
        ' Left joins keep every row in the Id range, even those with no account or group yet.
        ' Those rows show a blank NomeConto.
        sql = sql & vbNewLine & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql = sql & vbNewLine & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        sql = sql & vbNewLine & " WHERE  (T.Id between 1 and 7)"

        sql = sql & vbNewLine & " order by T.Description"
        Apri_Cs3()

        Dim Dt As New DataTable
        Command02 = cs3.CreateCommand
        Command02.CommandText = sql

        Dt.Clear()
        ' The DataTable holds all rows in memory, so the connection can be closed at the end of
        ' this method while the grid stays bound.
        Dt.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()

        Dim Bs As New BindingSource()
        Bs.DataSource = Dt
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = Bs

        If DataGrid2.DataSource IsNot Nothing Then
            For Each Column As DataGridViewColumn In DataGrid2.Columns
                ' Each header gets an auto-filter cell, so users can filter the grid by column
                ' values.
                Column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Column.HeaderCell)
                Column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs3, Command02)


        DataGrid2.Refresh()

        DataGrid2.ReadOnly = True
        ' From here on, errors are skipped, so a grid with fewer columns than expected still
        ' loads.
        On Error Resume Next


        DataGrid2.Columns(0).Visible = False


        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i

        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 250

        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 250


        ' Only Description and NomeConto stay visible. The idconto columns are hidden but can
        ' still be read by the double-click handler.
        For i = 1 To 2
            DataGrid2.Columns(i).Visible = True
        Next
        For i = 3 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next
    End Sub

    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        Me.Cursor = Cursors.WaitCursor
        If IsNt(C_Riga) Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' A keyset cursor with pessimistic locking opens just the one row chosen by C_Riga for
        ' editing.
        rrcd1.Open("Select * from tabellacontiutili where id = " & C_Riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error GoTo Rilascia

        rrcd1.Fields("idconto").Value = C_Conto
        ' idconto1 comes from Conto_Collegato applied to the account just set, so the two columns
        ' are changed together in one Update.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)


        rrcd1.Update()
        On Error GoTo 0


        rrcd1.Close()
        ' The selection is cleared and the grid reloaded, so the next change needs a new
        ' double-click.
        C_Riga = 0
        C_Conto = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        Ridimensiona_TabDC()
        On Error Resume Next

        Me.Cursor = Cursors.Default
        Exit Sub
' On failure, any pending edit is cancelled and the recordset closed before the error is
' re-raised, so rrcd1 is not left open for the next save.
Rilascia:
        Dim Errore As Exception = Err.GetException()
        If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        rrcd1.Close()
        Me.Cursor = Cursors.Default
        Throw Errore
    End Sub

    Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub

    Private Sub SitgenDC_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Back_Form()
    End Sub

    Private Sub TraduciFormSitgenChiusureBil()
        On Error Resume Next

        ' Language codes other than EN, ES, PO and FR fall back to the Italian "Descrizione".
        ' Label6 stays "Budget Item".
        Select Case Id_LinguaClient

            Case Is = "EN"

                Label5.Text = "Description"
                Label6.Text = "Budget Item"

            Case Is = "ES"

                Label5.Text = "Descripción"
                Label6.Text = "Artículos presupuestarios"

            Case Is = "PO"

                Label5.Text = "Descrição"
                Label6.Text = "Itens de orçamento"

            Case Is = "FR"

                Label5.Text = "Description"
                Label6.Text = "Postes budgétaires"

            Case Else

                Label5.Text = "Descrizione"
                Label6.Text = "Budget Item"
        End Select


    End Sub

    End Class
