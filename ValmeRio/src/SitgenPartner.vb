' Lets the user assign an account from the conti table to the TabellaContiUtiliTransfersHq row
' with ID 36, which DataGrid2 shows. Load translates the labels, fills the DCBItem1 combo with
' accounts of project 10000001 and loads the grid. Double-clicking a grid row copies its ID and
' idconto into the shared fields C_Riga and C_Conto. The combo's keys and its selection then
' change C_Conto. Command8 writes C_Conto into that row, reloads the grid and reads the current
' row again. F9 and F8 in the combo reload its list, F9 with a text filter and F8 with a wider set
' of accounts.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class SitgenPartner

    ''' <summary>
    ''' Account id to be saved, with 0 meaning none. It is set by a double-click or a combo
    ''' selection and reset to 0 by Delete and after a save.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' ID of the grid row being edited. Command8 uses it as the record key.
    ''' </summary>
    Dim C_Riga As Integer
    ''' <summary>
    ''' Replaced by cs3.CreateCommand on each grid load.
    ''' </summary>
    Private Command02 As New SqlCommand

    Private Sub DataGrid2_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid2.DoubleClick

        ' If IsNothing.IsNt returns True for the first cell, the handler leaves C_Riga and the
        ' other fields unchanged.
        If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then Exit Sub
        C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value

        ' From here on a failing read, such as a null idconto, does not stop the handler. C_Conto
        ' then stays 0.
        C_Conto = 0
        On Error Resume Next

        descrizione.Text = CType(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value, String)
        C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        DCBItem1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", C_Conto)
        Call DCBItem1.Focus()

    End Sub

    Private Sub DCBitem1_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCBItem1.Enter

        With DCBItem1
            Call .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DCBItem1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCBItem1.KeyPress

        ' Character codes 13 and 9 are Enter and Tab. Either one moves focus to the save button.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_Conto) Then Command8.Focus()
        End If

    End Sub

    Private Sub DCBItem1_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem1.KeyUp
        ' Delete without Shift clears the chosen account, so a save after it writes 0 to idconto.
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            C_Conto = 0
            DCBItem1.Text = ""
        End If
        ' Matches the typed text against both ContoReport and NomeConto. Quotes are doubled so the
        ' text stays inside the SQL literal: typing ab'c gives '%ab''c%'. The list keeps the
        ' IdTipoAnagrafica = 19 rule that Load uses.
        If e.KeyValue = Keys.F9 Then

            If Not IsNothing.IsNt(DCBItem1.Text) Then

                sql = "SELECT     P.IdConto"
                sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"

                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (IdProgetto = 10000001)"
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"

                sql = sql & vbCrLf & " and exists (select idconto from tipoanagrafica where idconto = P.idconto and tipoanagrafica.IdTipoAnagrafica = 19)"
                sql = sql & vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"

                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")

            End If
            ' The text is cleared even when nothing was typed and the list was not reloaded.
            DCBItem1.Text = ""

        Else
            ' Drops both the text filter and the type 19 rule. It lists accounts that have any
            ' tipoanagrafica row.
            If e.KeyValue = Keys.F8 Then

                sql = "SELECT     P.IdConto"
                sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"

                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (IdProgetto = 10000001)"
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"

                sql = sql & vbCrLf & " and exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql = sql & vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"

                Call CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")

                DCBItem1.Text = ""

            Else
            End If
        End If
    End Sub

    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted

        ' Skips the commit when no item carries a value, so C_Conto keeps its previous account.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub

        C_Conto = CType(DCBItem1.SelectedValue, Double)
        ' Replaces the typed text with the display text of the chosen item.
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Call Command8.Focus()

    End Sub

    Private Sub SitgenDC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Labels are translated before the combo and the grid are filled.
        Call TraduciFormSitgenPartner()
        Dim contoreport$ = ".0"

        sql = "SELECT     P.IdConto"
        sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (IdProgetto = 10000001)"
        ' This excludes codes ending in ".0", ".00", ".000" and ".0000", as F8 and F9 do.
        sql = sql & vbCrLf & " and  not  (contoreport  Like '%" & contoreport$ & "' OR contoreport Like '%" & contoreport$ & "0' OR contoreport Like '%" & contoreport$ & "00' OR contoreport Like '%" & contoreport$ & "000')"
        ' These clauses have no vbCrLf. Their leading spaces keep the SQL words apart.
        sql = sql & " and exists (select idconto from tipoanagrafica where idconto = P.idconto and tipoanagrafica.IdTipoAnagrafica = 19)"
        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"
        CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")

        Call Ridimensiona_TabDC()

    End Sub

    Private Sub Ridimensiona_TabDC()

        sql = "SELECT "
        sql = sql & vbCrLf & "T.ID as ID"
        sql = sql & vbCrLf & ", T.Description"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", T.idconto"
        sql = sql & vbCrLf & ", T.idconto1"
        sql = sql & vbCrLf & ", gruppicoge.idgruppo"
        sql = sql & vbCrLf & ", gruppicoge.dettagli "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TabellaContiUtiliTransfersHq AS T "
        sql = sql & vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        ' Only the row with ID 36 is loaded, so the grid holds that row at most.
        sql = sql & vbCrLf & " WHERE  (T.Id=36  )"

        sql = sql & vbCrLf & " order by T.Description"

        Call Apri_Cs3()

        Dim d As New DataTable
        Command02 = cs3.CreateCommand()
        Command02.CommandText = sql

        d.Clear()
        ' Reads the whole result into d before the command is disposed.
        d.Load(Command02.ExecuteReader())

        Call Command02.Dispose()



        DataGrid2.InitializeLifetimeService()
        Dim sorgenteDati As New BindingSource(d, Nothing)
        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = sorgenteDati
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Wraps each header in an auto-filter header cell, so the user can filter the grid
                ' by column.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next

        End If

        DataGrid2.RowTemplate.Height = 19

        Call Cs_close(cs3, Command02)

        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True
        ' From here on a column step that fails, such as an index beyond the loaded columns, is
        ' skipped and the method goes on.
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


        ' Leaves only Description (column 1) and NomeConto (column 2) visible. ID and the idconto,
        ' idconto1 and gruppicoge columns stay hidden.
        For i = 1 To 2
            DataGrid2.Columns(i).Visible = True
        Next
        For i = 3 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next

    End Sub

    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click

        Me.Cursor = Cursors.WaitCursor

        ' If IsNothing.IsNt returns True for C_Riga, nothing is written and the cursor is
        ' restored.
        If IsNothing.IsNt(C_Riga) Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        On Error GoTo Rilascia
        ' A keyset cursor with a pessimistic lock holds the row while its two fields are changed
        ' and updated.
        rrcd1.Open("Select * from TabellaContiUtiliTransfersHq where id = " & C_Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.Fields("idconto").Value = C_Conto
        ' idconto1 is computed from the idconto value just stored. The grid joins idconto1 to
        ' gruppicoge.IDGruppo.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

        rrcd1.Update()
        rrcd1.Close()

        C_Conto = 0

        descrizione.Text = ""
        DCBItem1.Text = ""


        Call Ridimensiona_TabDC()


        On Error Resume Next

        ' Fills the description and account fields again from the row that is current after the
        ' reload. Resume Next keeps a failure here, such as no current row, from reaching
        ' Rilascia.
        Call Me.DataGrid2_DoubleClick(sender, e)

        On Error GoTo 0
        Me.Cursor = Cursors.Default
        Exit Sub
Rilascia:
        ' The exception is captured before cleanup, so the original error is rethrown after the
        ' recordset is released.
        Dim Errore As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            ' A pending edit is cancelled first, so the recordset can be closed without keeping
            ' the changed fields.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Me.Cursor = Cursors.Default
        Throw Errore
    End Sub

    Private Sub CommandClose_Click(sender As Object, e As EventArgs) Handles CommandClose.Click

        Me.Close()

    End Sub

    Private Sub SitgenDC_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Back_Form runs on every close, whether from CommandClose or any other way.
        Call Back_Form()

    End Sub
    Private Sub TraduciFormSitgenPartner()
        On Error Resume Next
        ' Any other code, including an empty one, gets the Italian description label with "Budget
        ' Item".
        Select Case Id_LinguaClient

            Case "EN"
                Me.Label5.Text = "Description"
                Me.Label6.Text = "Budget Item"

            Case "ES"
                Me.Label5.Text = "Descripción"
                Me.Label6.Text = "Artículos presupuestarios"

            Case "PO"
                Me.Label5.Text = "Descrição"
                Me.Label6.Text = "Itens de orçamento"

            Case "FR"
                Me.Label5.Text = "Description"
                Me.Label6.Text = "Postes budgétaires"

            Case Else
                Me.Label5.Text = "Descrizione"
                Me.Label6.Text = "Budget Item"

        End Select
    End Sub

End Class
