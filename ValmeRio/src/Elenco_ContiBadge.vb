' Maintains the ContiBadge table, which pairs an account id from conti with an achi value of 1, 2
' or 3 taken from three option buttons, and lists those pairs in DataGrid2. Picking an account in
' DataCombo1, pressing Enter or Tab there, or clicking Command2 runs Salvataggio. Salvataggio
' inserts a new row, or updates the row that a grid double-click loaded through Visualizza. The
' fields C_Conto, C_achi and C_Autonumber carry the current selection between these handlers.
' Azzera clears the account and row id but keeps C_achi, so the checked option carries into the
' next save. Ridimensiona reloads the grid after every change.
Imports ADODB

Partial Class Elenco_ContiBadge
    Inherits System.Windows.Forms.Form

    Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable

    Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
    ''' <summary>
    ''' SQL text last used to fill DataGrid2, stored by Ridimensiona.
    ''' </summary>
    Private StringaExportDataGrid2 As String

    ''' <summary>
    ''' Index of the grid row last opened by Visualizza; save and delete scroll back to it after the
    ''' grid has been reloaded.
    ''' </summary>
    Dim Absolute_Position As Integer
    ''' <summary>
    ''' Account id, set from the combo's SelectedValue or from a grid row's idconto cell.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' Set to 1, 2 or 3 by the option button handlers or by Visualizza; Azzera does not reset it.
    ''' </summary>
    Dim C_achi As Double
    ''' <summary>
    ''' idautonumber of the row loaded for editing; it is reset to 0 after each save or delete.
    ''' </summary>
    Dim C_Autonumber As Double
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Writes the current account/achi pair and reports failure only through the shared Errore
    ''' flag, which callers clear beforehand and test afterwards.
    ''' </summary>
    Private Sub Salvataggio()
        ' A missing account or option sets Errore, so the caller skips Azzera and the user's input
        ' stays on screen.
        If IsNothing.IsNt(C_Conto) Then
            MsgBox(S_MancaConto)
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(C_achi) Then
            MsgBox(S_NonCompleto)
            Errore = True
            Exit Sub
        End If

        ' Looks for an existing row with the same account and achi value, so the same pair is
        ' never stored twice.
        TblInput = " select * from ContiBadge"
        TblInput = TblInput & " where"
        TblInput = TblInput & " idconto =" & C_Conto
        TblInput = TblInput & " and"
        TblInput = TblInput & " achi =" & C_achi
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' On a duplicate nothing is written and Errore stays False, so the form is reset here and
        ' the caller runs Azzera once more.
        If Not rrcd0.EOF Then
            ' record già presente 
            Close_rrcd()
            Azzera()
            Close_rrcd()
            Exit Sub
        Else
            Close_rrcd()

            ' Chooses between inserting a new row and editing the loaded row. With no loaded row
            ' id, AddNew creates a record; otherwise the row with that idautonumber is opened and
            ' overwritten.
            If IsNothing.IsNt(C_Autonumber) Then
                TblInput = "select * from ContiBadge"
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.AddNew()
            Else
                TblInput = "select * from ContiBadge " & " where ContiBadge.idautonumber=" & C_Autonumber
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1.MoveFirst()
            End If
            rrcd1.Fields.Item("achi").Value = (C_achi)
            rrcd1.Fields.Item("idconto").Value = (C_Conto)
            rrcd1.Update()
            ' C_achi is left as it is, so the next account picked is saved with the same option.
            C_Conto = 0
            C_Autonumber = 0
            DataCombo1.Text = ""
            Close_rrcd()
        End If

        ' From here errors are ignored; for example, a saved Absolute_Position past the last row
        ' after a reload is simply skipped.
        On Error Resume Next
        Ridimensiona()
        DataGrid2.FirstDisplayedScrollingRowIndex = Absolute_Position
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(Absolute_Position).Selected = True

        DataCombo1.Text = ""
        Exit Sub
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' AB_Cancella gates deletion; without it the user only gets a message.
        If Not AB_Cancella Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        ' Delete only acts on a row first loaded by double-clicking the grid, since only that sets
        ' C_Autonumber.
        If Not IsNothing.IsNt(C_Autonumber) Then
            If MsgBox(S_SicuroCancella, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                EseguiSqlComm("delete from ContiBadge where idautonumber = " & C_Autonumber)
            End If
            ' The selection is cleared and the grid reloaded even when the user answers No.
            C_Conto = 0
            C_Autonumber = 0
            On Error Resume Next
            Ridimensiona()

            On Error Resume Next
            DataGrid2.FirstDisplayedScrollingRowIndex = Absolute_Position
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(Absolute_Position).Selected = True
        End If

        Exit Sub
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' Same sequence as the combo handlers: clear Errore, save, and reset the form only if the
        ' save did not flag an error.
        Errore = False
        Salvataggio()
        If Errore = True Then
            Exit Sub
        Else
            Azzera()
        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Asc(eventArgs.KeyChar)

        ' 13 is Enter and 9 is Tab; any other key leaves the combo alone.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' Without a chosen account the key does nothing, so no "missing account" message
            ' appears.
            If IsNothing.IsNt(C_Conto) Then
                Exit Sub
            Else
                Errore = False
                Salvataggio()
                If Errore = True Then
                    Exit Sub
                Else
                    Azzera()
                End If
            End If
        End If

        Exit Sub
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        ' SelectedValue is the idconto value member set by CaricaCB. The save runs at once with
        ' the current C_achi; for example, with Option2 checked, picking account 57 stores the
        ' pair (57, 2).
        C_Conto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Errore = False
        Salvataggio()
        If Errore = True Then
            Exit Sub
        Else
            Azzera()
        End If
    End Sub

    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick
        ' Loads the clicked row into the fields and moves focus to the combo, ready for the next
        ' edit.
        Visualizza()
        DataCombo1.Focus()
    End Sub

    Private Sub Elenco_ContiBadge_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormElenco_ContiBadge()
        On Error Resume Next

        ' The combo shows NomeConto before contoreport, while the grid puts contoreport first.
        ' Text copied from a grid row by Visualizza therefore uses the grid's order.
        sql = "SELECT IdConto, NomeConto + ' ' + contoreport as nomeconto FROM conti  "
        sql = sql & vbCrLf & " where "
        ' Leaves out several special accounts from the F_Conto functions, accounts linked in
        ' tipoanagrafica, and some group/mastro combinations.
        sql = sql & vbCrLf & " idprogetto = 10000001 and not number = '0' "
        sql = sql & vbCrLf & " and not idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " and not idconto = " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " and not idconto = " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " and not idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica TT where TT.idconto=conti.idconto)"
        sql = sql & vbCrLf & " and not (conti.idgruppi like 'A.%' and idmastro=3)"
        sql = sql & vbCrLf & " and not (conti.idgruppi like 'D.%' and idmastro=3)"
        sql = sql & vbCrLf & " and not (conti.idgruppi like 'E.%' and idmastro=2)"
        sql = sql & vbCrLf & " order by nomeconto"


        CaricaCB(DataCombo1, sql, "nomeconto", "idconto")

        On Error Resume Next

        Ridimensiona()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rebuilds DataGrid2 from a fresh query each time. Because column settings go by position,
    ''' they rely on the select list order: IDAutonumber, nomeconto, idconto, Achi.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next

        TblInput = "SELECT "
        TblInput = TblInput & " ContiBadge.IDAutonumber,"
        TblInput = TblInput & " contoreport + ' ' + NomeConto as nomeconto, "
        TblInput = TblInput & " ContiBadge.IdConto as idconto, "
        TblInput = TblInput & " Achi "
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " ContiBadge inner JOIN  "
        TblInput = TblInput & " conti ON ContiBadge.IdConto = conti.IdConto"
        TblInput = TblInput & " order by"
        TblInput = TblInput & " contoreport + ' ' + NomeConto "


        Apri_Cs()
        Dim dt As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = TblInput
        StringaExportDataGrid2 = Command.CommandText

        dt.Clear()

        ' The reader's rows are copied into a new DataTable, so the connection can be closed with
        ' Cs_close while the grid stays bound.
        dt.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid2.InitializeLifetimeService()

        Dim MyBindingSource As New BindingSource(dt, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = MyBindingSource
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header cell is wrapped in an auto-filter header cell so the user can filter
                ' by column; this is redone on every reload.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)

            Next
        End If
        DataGrid2.RowTemplate.Height = 19


        Cs_close(cs, Command)

        ' Editing is allowed only while the data is bound; afterwards the grid and each column are
        ' locked read-only.
        DataGrid2.ReadOnly = True

        On Error Resume Next

        ' The id columns stay hidden but are still read by name in Visualizza.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 420
        DataGrid2.Columns(2).Visible = False

        DataGrid2.Columns(3).Width = 40
        DataGrid2.Columns(3).HeaderText = "Quali sedi"

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i
        TraduciPFormsCondDG_14.TraduciFormDataGrid_elenco_ContiBadge()

    End Sub

    Private Sub Azzera()

        C_Autonumber = 0
        C_Conto = 0
        DataCombo1.Text = ""

        On Error Resume Next

        Ridimensiona()

    End Sub
    Private Sub Visualizza()
        ' Guards on the row count before CurrentRow is read.
        If IsNothing.IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If


        Dim Riga As DataGridViewRow

        ' Remembered so Salvataggio and Command1_Click can scroll back to this row after a reload.
        Absolute_Position = DataGrid2.CurrentRow.Index
        Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index)

        On Error Resume Next
        C_Autonumber = Riga.Cells("IdAutonumber").Value
        C_achi = Riga.Cells("achi").Value
        C_Conto = Riga.Cells("idconto").Value
        If Not IsNothing.IsNt(Riga.Cells("nomeconto").Value) Then
            DataCombo1.Text = Riga.Cells("nomeconto").Value
        End If
        If IsNothing.IsNt(C_achi) Then
            Exit Sub
        End If
        ' Checking an option also fires its CheckedChanged handler, which sets C_achi to the same
        ' value.
        If C_achi = 1 Then
            Option1.Checked = True
            Option2.Checked = False
            Option3.Checked = False
        End If
        If C_achi = 2 Then
            Option1.Checked = False
            Option2.Checked = True
            Option3.Checked = False
        End If
        If C_achi = 3 Then
            Option1.Checked = False
            Option2.Checked = False
            Option3.Checked = True
        End If

        Riga = Nothing

    End Sub

    Private Sub Elenco_ContiBadge_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        TreatForms.Back_Form()

    End Sub

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        ' Acts only when this button becomes checked, so unchecking the other two in turn does not
        ' start another round of updates.
        If eventSender.Checked Then
            If Option1.Checked Then
                Option3.Checked = False
                Option2.Checked = False
                C_achi = 1
            End If
        End If

    End Sub

    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then
            If Option2.Checked Then

                Option1.Checked = False
                Option3.Checked = False
                C_achi = 2
            End If
        End If

    End Sub

    Private Sub Option3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option3.CheckedChanged
        If eventSender.Checked Then
            If Option3.Checked Then

                Option1.Checked = False
                Option2.Checked = False
                C_achi = 3
            End If
        End If

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If


    End Sub

    Private Sub TraduciFormElenco_ContiBadge()
        On Error Resume Next


        ' Any language code other than EN, ES, PO or FR gets the Italian texts.
        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Account"
                Label21.Text = "Request Handling BADGE"

                Option1.Text = "All branches"
                Option2.Text = "Only Head Q"
                Option3.Text = "Only other branches"
            Case "ES"
                Label1.Text = "Cuenta"
                Label21.Text = "Gestión de la petición BADGE"

                Option1.Text = "Todas las Oficinas"
                Option2.Text = "Sólo Rama C."
                Option3.Text = "Sólo otras Ramas"
            Case "PO"
                Label1.Text = "Conta"
                Label21.Text = "BADGEs pedido de Manuseio"

                Option1.Text = "Todos os Filials"
                Option2.Text = "Só Sede C."
                Option3.Text = "Só os outros Filial"
            Case "FR"
                Label1.Text = "Compte"
                Label21.Text = "BADGE Demande de manutention"

                Option1.Text = "Tous les Branche"
                Option2.Text = "Seuls Siège Pr."
                Option3.Text = "Seule d'autres Branche"

            Case Else
                Label1.Text = "Conto"
                Label21.Text = "Gestione richiesta BADGE"

                Option1.Text = "Tutte le sedi"
                Option2.Text = "Solo sede centrale"
                Option3.Text = "Solo altre sedi"
        End Select

    End Sub

End Class
