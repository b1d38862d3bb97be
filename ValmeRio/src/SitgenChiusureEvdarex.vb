' Lets the user assign an account from conti to each of the fixed rows 90 to 98 of
' tabellacontiutili. On load it translates the labels and fills the account combo. It then inserts
' any of rows 90 to 98 that are missing, with default descriptions, and binds the grid to those
' rows joined to their account. Double-clicking a grid row puts the row's ID in C_Riga and its
' account in C_Conto. The combo can change C_Conto, and Command8 writes the account back, clears
' both fields and reloads the grid.
Imports System.Data.SqlClient

Public Class SitgenChiusureEvdarex

    ''' <summary>
    ''' Account id chosen for the edited row, with 0 as the cleared value; it is set by double-click
    ''' or combo commit and reset by Delete or after a save.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' ID of the tabellacontiutili row being edited; only the grid double-click sets it, and a save
    ''' resets it to 0.
    ''' </summary>
    Dim C_Riga As Integer

    Dim Command02 As New SqlCommand

    Private Sub DataGrid2_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid2.DoubleClick

        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then

            ' ID is read before On Error Resume Next, so a failure here still raises, while the
            ' later reads that fail leave C_Conto at the 0 set next.
            C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
            C_Conto = 0

            ' An unmapped row has a null idconto from the left join, so the assignment below fails
            ' silently and C_Conto stays 0.
            On Error Resume Next

            descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
            C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value

            ' Only the combo text is set here; the chosen account lives in C_Conto, not in the
            ' combo's SelectedValue.
            DCBItem1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", C_Conto)

            DCBItem1.Focus()

        End If

    End Sub


    '---------------------------------------------------------------------------------
    Private Sub DCBitem1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selecting all the text lets new typing replace it, ready for an F8 search.
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub DCBItem1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCBItem1.KeyPress
        ' Enter (13) or Tab (9) moves focus to the save button, gated on IsNt(C_Conto).
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Conto) Then
                Command8.Focus()
            End If
        End If
    End Sub

    'DCBItem1_KeyUp
    Private Sub DCBItem1_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem1.KeyUp
        'PULISCI AZZERA
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            ' Delete without Shift clears the chosen account, so a save made now writes 0 as
            ' idconto.
            C_Conto = 0
            DCBItem1.Text = ""
        End If

        'cerca
        If e.KeyValue = Keys.F8 Then
            ' F8 lists accounts whose code or name contains the typed text; single quotes are
            ' doubled to keep the SQL literal intact, so typing Don's becomes '%Don''s%'.
            If Not IsNt(DCBItem1.Text) Then
                sql = "SELECT     P.IdConto"
                sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (IdProgetto = 10000001)"
                ' Report codes ending in .0, .00, .000 or .0000 are left out, so a code such as
                ' 1.00 never appears.
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                ' Accounts referenced by tipoanagrafica are left out of every list.
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

                sql = sql & vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            End If
            ' Text is cleared after the reload, and also when nothing was typed, so the user then
            ' picks from the dropdown.
            DCBItem1.Text = ""
        Else
            'carica tutto
            If e.KeyValue = Keys.F9 Then
                ' F9 runs the same query without the text filter, listing every eligible account.
                sql = "SELECT     P.IdConto"
                sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (IdProgetto = 10000001)"
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"

                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

                sql = sql & vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")

                DCBItem1.Text = ""
            Else
            End If
        End If

    End Sub

    Private Sub DCBItem1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem1.SelectionChangeCommitted
        ' SelectedValue can be Nothing when the list is empty; C_Conto is then kept.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        ' The value member is IdConto, so C_Conto becomes the account id, and focus moves to the
        ' save button.
        C_Conto = DCBItem1.SelectedValue
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Command8.Focus()
    End Sub

    Private Sub SitgenDC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TraduciFormSitgenChiusureEvdarex()

        ' The four LIKE patterns built from this give the same suffix exclusions as the F8 and F9
        ' queries.
        Dim ContoContabilita As String = ".0"

        sql = "SELECT     P.IdConto"
        sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (IdProgetto = 10000001)"
        ' On load report codes ending in ".0" to ".0000" are excluded, as in the F8/F9 lists.
        sql = sql & vbCrLf & " and  not  (contoreport  Like '%" & ContoContabilita & "' OR contoreport Like '%" & ContoContabilita & "0' OR contoreport Like '%" & ContoContabilita & "00' OR contoreport Like '%" & ContoContabilita & "000')"
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"

        CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")


        ' Rows are seeded before the grid loads so that newly inserted rows show at once.
        CaricaSitgen()
        Ridimensiona_TabDC()

    End Sub

    Private Sub CaricaSitgen()
        ' Any error in an iteration is ignored and the loop moves on to the next id.
        On Error Resume Next
        For i = 90 To 98
            With rrcd1
                ' A keyset cursor with pessimistic locking lets the recordset take AddNew and
                ' Update.
                rrcd1.Open("SELECT * FROM tabellacontiutili where id = " & i, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' A row is inserted only when its id is absent, so existing descriptions and
                ' mappings are never overwritten and repeated loads add nothing.
                If rrcd1.EOF Then
                    'inserisci
                    rrcd1.AddNew()
                    rrcd1("id").Value = i
                    If i = 90 Then rrcd1("Description").Value = "Debito V/Donor"
                    If i = 91 Then rrcd1("Description").Value = "Credito V/Donor"
                    If i = 92 Then rrcd1("Description").Value = "Credito V/Ong"
                    If i = 93 Then rrcd1("Description").Value = "Proventi Apporto Donor"
                    If i = 94 Then rrcd1("Description").Value = "Proventi Apporto Cofin"
                    If i = 95 Then rrcd1("Description").Value = "Proventi Progetti Realizzati"
                    If i = 96 Then rrcd1("Description").Value = "Proventi Apporto Ong Forfait"
                    If i = 97 Then rrcd1("Description").Value = "Progetto - Risultato Esercizio"
                    If i = 98 Then rrcd1("Description").Value = " Recupero quote struttura"
                    rrcd1.Update()
                End If
                rrcd1.Close()
            End With
        Next i

    End Sub

    Private Sub Ridimensiona_TabDC()

        ' Left joins keep rows with no account or no group; their conti and gruppicoge columns
        ' come back null.
        sql = "SELECT "
        sql = sql & vbCrLf & "T.ID as ID"
        sql = sql & vbCrLf & ", T.Description"

        sql = sql & vbCrLf & ", C.ContoReport"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", T.idconto"

        sql = sql & vbCrLf & ", T.idconto1"
        sql = sql & vbCrLf & ", gruppicoge.idgruppo"
        sql = sql & vbCrLf & ", gruppicoge.dettagli "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TabellaContiUtili AS T "
        sql = sql & vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        ' The range also includes 99, which CaricaSitgen does not create.
        sql = sql & vbCrLf & " WHERE  (T.Id between 90 And 99)"

        sql = sql & vbCrLf & " order by T.Description"

        Apri_Cs3()
        Dim ds As New DataTable

        ' All rows are loaded into the DataTable before Cs_close, so the grid keeps its data after
        ' the connection is closed.
        Command02 = cs3.CreateCommand()
        Command02.CommandText = sql
        ds.Clear()
        ds.Load(Command02.ExecuteReader())
        Command02.Dispose()


        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(ds, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header is replaced with an auto-filter header cell wrapping the old one.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs3, Command02)

        DataGrid2.Refresh()

        DataGrid2.ReadOnly = True

        ' Errors are ignored for the column setup below, so a missing column index is skipped.
        On Error Resume Next
        ' Column 0 (ID) and columns 4 and up (idconto, idconto1, idgruppo, dettagli) are hidden,
        ' yet the double-click still reads ID and idconto by name.
        DataGrid2.Columns(0).Visible = False
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 250

        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 80

        DataGrid2.Columns(3).HeaderText = "Conto"
        DataGrid2.Columns(3).Width = 250

        For i = 1 To 3
            DataGrid2.Columns(i).Visible = True
        Next i

        For i = 4 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next i

    End Sub

    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click

        ' Nothing is saved until a grid row has been double-clicked.
        If IsNt(C_Riga) Then Exit Sub

        Cursor = Cursors.WaitCursor

        ' Any failure jumps to Rilascia, which cancels a pending edit, closes the recordset,
        ' restores the cursor and rethrows.
        On Error GoTo Rilascia
        rrcd1.Open("Select * from tabellacontiutili where id = " & C_Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1("idconto").Value = C_Conto
        ' idconto1 is derived from the idconto just assigned, through Conto_Collegato, and the
        ' grid joins it to gruppicoge.
        rrcd1("idconto1").Value = Conto_Collegato(rrcd1("idconto").Value)
        rrcd1.Update()
        rrcd1.Close()

        ' Clearing the selection makes the next save need a new double-click.
        C_Riga = 0
        C_Conto = 0
        descrizione.Text = ""
        DCBItem1.Text = ""

        Ridimensiona_TabDC()

        On Error Resume Next
        Cursor = Cursors.Default
        Exit Sub
Rilascia:
        ' The exception is captured before cleanup so the calls that follow cannot replace it.
        Dim Errore As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Cursor = Cursors.Default
        Throw Errore
    End Sub

    Private Sub CommandClose_Click(sender As Object, e As EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub

    Private Sub SitgenDC_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Back_Form runs on every close, including one from CommandClose.
        Back_Form()
    End Sub

    Private Sub TraduciFormSitgenChiusureEvdarex()

        On Error Resume Next

        ' Codes other than EN, ES, PO and FR fall back to the Italian description label.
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
