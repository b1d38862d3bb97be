' Lets the user assign a GruppiCoge group to fixed rows of tabellacontiutili. On load it
' translates the labels and fills DCBItem1 with groups that tipoanagrafica does not use as
' idconto1. CaricaSitgen then creates or resets rows 91–106, and Ridimensiona_TabDC shows rows
' 91–99 in DataGrid2; that order lets the grid show the reset rows. Double-clicking a grid row
' fills C_Riga and C_Gruppo, and the combo's keys and selection change C_Gruppo. Command8 writes
' C_Gruppo into row C_Riga and reloads the grid.
Imports System.Data.SqlClient

Public Class SitgenChiusureVellalor

    ''' <summary>
    ''' Group id chosen for the current row, where 0 means none. Double-click, combo selection and
    ''' Delete set it, and a successful save resets it.
    ''' </summary>
    Dim C_Gruppo As Double
    ''' <summary>
    ''' ID of the grid row last double-clicked: the tabellacontiutili row that Command8 updates.
    ''' </summary>
    Dim C_Riga As Integer
    Dim Command02 As SqlCommand = New SqlCommand

    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        ' The first cell is the hidden ID column, so a row with an empty ID leaves the current
        ' choice unchanged.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) = True Then
            Exit Sub
        End If

        C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value

        ' From here a failing read is skipped; a null IdGruppo leaves C_Gruppo at 0. C_Riga above is
        ' read before this line, so a missing ID column still raises an error.
        C_Gruppo = 0
        On Error Resume Next
        descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
        C_Gruppo = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdGruppo").Value
        ' Shows the group as Dettagli plus BudgetItem, the same text the combo lists, without
        ' changing C_Gruppo.
        DCBItem1.Text = CaricaValore("GruppiCoge", "Dettagli+' ' +BudgetItem", "IdGruppo", C_Gruppo)
        DCBItem1.Focus()
    End Sub


    Private Sub DCBitem1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selects all the text so typing replaces it before an F8 search.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCBItem1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        ' Enter (13) or Tab (9) moves focus to the save button unless IsNt reports C_Gruppo as
        ' empty.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Gruppo) = True Then
            Else
                Command8.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp

        ' Delete without Shift clears the choice; saving then writes 0 into IdConto1.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Gruppo = 0
            DCBItem1.Text = ""
        End If

        ' Key value 119 (F8) filters the list by the typed text. Empty text leaves the list as it
        ' was, and the text is cleared either way so the user picks from the dropdown.
        If e.KeyValue = 119 Then
            If IsNt(DCBItem1.Text) Then
            Else
                sql = "SELECT     P.IdGruppo"
                sql = sql & vbCrLf & ", P.Dettagli + ' ' + P.BudgetItem as Dettagli"
                sql = sql & vbCrLf & " FROM        GruppiCoge AS P "
                sql = sql & vbCrLf & " where  "
                ' Groups already referenced as idconto1 by tipoanagrafica are never offered.
                sql = sql & vbCrLf & " not exists (select idconto1 from tipoanagrafica where idconto1 = P.IdGruppo)"
                sql = sql & vbCrLf & " AND ("
                ' Single quotes are doubled so the typed text stays inside the LIKE literal, and
                ' the % on both sides matches it anywhere in the column.
                sql = sql & vbCrLf & " BudgetItem like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR Dettagli like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & " ORDER BY "
                sql = sql & " Dettagli"
                CaricaCB(DCBItem1, sql, "Dettagli", "IdGruppo")
            End If
            DCBItem1.Text = ""
        ElseIf e.KeyValue = 120 Then
            sql = "SELECT     P.IdGruppo"
            sql = sql & vbCrLf & ", P.Dettagli + ' ' + P.BudgetItem as Dettagli"
            sql = sql & vbCrLf & " FROM        GruppiCoge AS P "
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " not exists (select idconto1 from tipoanagrafica where idconto1 = P.IdGruppo)"
            sql = sql & " ORDER BY "
            sql = sql & " Dettagli"
            CaricaCB(DCBItem1, sql, "Dettagli", "IdGruppo")
            DCBItem1.Text = ""

        End If
    End Sub

    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
        ' A commit with no value is ignored. Otherwise the id is kept, the shown text is fixed to
        ' the item and focus goes to save.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        C_Gruppo = DCBItem1.SelectedValue
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Command8.Focus()
    End Sub


    Private Sub SitgenChiusureVellalor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormMe()
        Dim xFiller As String
        xFiller = ".0"

        sql = "SELECT     P.IdGruppo"
        sql = sql & vbCrLf & ", P.Dettagli + ' ' + P.BudgetItem as Dettagli"
        sql = sql & vbCrLf & " FROM        GruppiCoge AS P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " not exists (select idconto1 from tipoanagrafica where idconto1 = P.IdGruppo)"
        sql = sql & " ORDER BY "
        sql = sql & " Dettagli"
        ' Same unfiltered group query as F9.
        CaricaCB(DCBItem1, sql, "Dettagli", "IdGruppo")

        CaricaSitgen()
        Ridimensiona_TabDC()
    End Sub


    Private Sub SitgenChiusureVellalor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Back_Form()
    End Sub

    Private Sub CaricaSitgen()
        ' A failing statement is skipped and the loop goes on, so errors on one id do not stop the
        ' others and are not reported.
        On Error Resume Next
        i = 91
        ' Covers ids 91 to 106, opening each row by ADO keyset cursor (1) with pessimistic locking
        ' (2).
        Do Until i > 106
            With rrcd1
                .Open("SELECT * FROM tabellacontiutili where id = " & i, cn, 1, 2)

                ' A missing id is inserted with both accounts at 0, so the fixed values below
                ' always have a row to land on.
                If .EOF Then
                    .AddNew()
                    .Fields("id").Value = i
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 0
                End If

                ' Each id gets a fixed Description. Most also set IdConto to 0 and a fixed group
                ' in IdConto1 for the UPDATE statements below to resolve. Ids 93–95 set IdConto
                ' from Id_ContoIntroiti, and 96, 97 and 99 set both columns.
                If i = 91 Then
                    .Fields("Description").Value = "Costi LOCO da ripartire"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 499001
                End If

                If i = 92 Then
                    .Fields("Description").Value = "Costi Italia Da Ripartire"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 498001
                End If

                If i = 93 Then
                    .Fields("Description").Value = "Proventi Apporto Donor"
                    .Fields("IdConto").Value = Id_ContoIntroiti()
                End If

                If i = 94 Then
                    .Fields("Description").Value = "Proventi Apporto Cofin"
                    .Fields("IdConto").Value = Id_ContoIntroiti()
                End If

                If i = 95 Then
                    .Fields("Description").Value = "Proventi Progetti Realizzati"
                    .Fields("IdConto").Value = Id_ContoIntroiti()
                End If

                If i = 96 Then
                    .Fields("Description").Value = "Rec. Quote Str./Proventi Apporto Ong Forfait"
                    .Fields("IdConto").Value = 10004728
                    .Fields("IdConto1").Value = 782001
                End If

                If i = 97 Then
                    .Fields("Description").Value = "OH Recupero quote struttura"
                    .Fields("IdConto").Value = 10042050
                    .Fields("IdConto1").Value = 1281001
                End If

                If i = 98 Then
                    ' Id 98 gets only a description: an existing row keeps its accounts, and a new
                    ' one keeps the zeros set above.
                    .Fields("Description").Value = "G/C Chiusure Pogetti"

                End If

                If i = 99 Then
                    .Fields("Description").Value = "CONTO TRANSITO G/C TRA PROGETTI"
                    .Fields("IdConto").Value = 10001082
                    .Fields("IdConto1").Value = 561001
                End If

                If i = 100 Then
                    .Fields("Description").Value = "Sopravvenienze attive"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 405001
                End If

                If i = 101 Then
                    .Fields("Description").Value = "Sopravvenienze passive"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 447001
                End If


                If i = 102 Then
                    .Fields("Description").Value = "Altre Sopravvenienze attive"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 452001
                End If

                If i = 103 Then
                    .Fields("Description").Value = "Abbuoni e arrotondamenti passivi"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 708001
                End If

                If i = 104 Then
                    .Fields("Description").Value = "Chiusura costi SC"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 870001
                End If


                If i = 105 Then
                    .Fields("Description").Value = "Spese da allocare"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 1496001
                End If

                If i = 106 Then
                    .Fields("Description").Value = "Prestito di personale a progetti"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 399001
                End If

                ' The recordset is closed on each pass so the next id can be opened on the same
                ' rrcd1.
                .Update()
                .Close()
            End With
            i = i + 1
        Loop

        ' Runs in order. First, rows with an account get IdConto1 replaced by that account's group
        ' from Conti. Next, rows with a group get IdConto set to the lowest account of that group
        ' in project 10000001. For example, row 91 (IdConto 0, IdConto1 499001) is skipped by the
        ' first statement and gets IdConto from the second; if no account matches, the subquery
        ' gives NULL.
        cn.Execute("UPDATE tabellacontiutili SET IdConto1 = (SELECT IdGruppoCoge from Conti where IdConto = tabellacontiutili.idConto) WHERE IdConto > 0 ")
        cn.Execute("UPDATE tabellacontiutili SET IdConto = (SELECT Min(IdConto) from Conti where IdGruppoCoge = tabellacontiutili.idConto1 and IdProgetto = 10000001) WHERE IdConto1 > 0 ")

        ' Removes any row in the whole table with no Description, not only ids 91–106.
        cn.Execute("DELETE FROM tabellacontiutili where Description IS NULL")
    End Sub

    ''' <summary>
    ''' Shows only ids 91–99, though CaricaSitgen keeps 91–106. The left join keeps rows whose
    ''' IdConto1 matches no group, with their group columns null.
    ''' </summary>
    Private Sub Ridimensiona_TabDC()
        sql = "SELECT "
        sql = sql & vbCrLf & "T.ID as ID"
        sql = sql & vbCrLf & ", T.Description"
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem"
        sql = sql & vbCrLf & ", gruppicoge.dettagli "
        sql = sql & vbCrLf & ", T.IdConto"
        sql = sql & vbCrLf & ", T.IdConto1"
        sql = sql & vbCrLf & ", gruppicoge.idgruppo"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TabellaContiUtili AS T "
        sql = sql & vbCrLf & " left JOIN gruppicoge ON T.Idconto1 = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " WHERE  (T.Id between 91 And 99)"
        sql = sql & vbCrLf & " order by T.Id, T.Description"
        Apri_Cs3()
        Dim DT_Contotransito As New System.Data.DataTable
        Command02 = cs3.CreateCommand
        Command02.CommandText = sql

        DT_Contotransito.Clear()

        ' The reader is loaded fully into a DataTable, so the grid keeps its data after the
        ' command and connection are closed below.
        DT_Contotransito.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim BS_Contotransito As New BindingSource(DT_Contotransito, Nothing)
        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = BS_Contotransito
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Every column gets an auto-filter header cell.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs3, Command02)
        DataGrid2.Refresh()

        DataGrid2.ReadOnly = True
        ' Later column settings are skipped without error if the grid has fewer columns than
        ' indexed.
        On Error Resume Next
        DataGrid2.Columns(0).Visible = False

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        DataGrid2.Columns(0).Visible = False
        ' Columns by index: 0 ID (hidden), 1 Description, 2 BudgetItem, 3 dettagli, both of the
        ' last two headed "Conto". IdConto, IdConto1 and idgruppo stay hidden, but double-click
        ' still reads them by name.
        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 250
        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 80
        DataGrid2.Columns(3).HeaderText = "Conto"
        DataGrid2.Columns(3).Width = 250
        For i = 1 To 3
            DataGrid2.Columns(i).Visible = True
        Next
        For i = 4 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next

    End Sub

    Private Sub Command8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command8.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Nothing is saved unless IsNt reports a row as picked.
        If IsNt(C_Riga) = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        On Error GoTo Rilascia
        With rrcd1
            ' Saves IdConto as 0 and the chosen group as IdConto1; this handler does not look up
            ' an account for the group.
            .Open("Select * from tabellacontiutili where id = " & C_Riga, cn, 1, 2)
            .Fields("IdConto").Value = 0
            .Fields("IdConto1").Value = C_Gruppo
            .Update()
            .Close()
        End With

        ' Clears the choice, so the next save needs a new double-click; the grid reload shows the
        ' saved group.
        C_Gruppo = 0
        C_Riga = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        Ridimensiona_TabDC()
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Cancels a pending edit and closes the recordset so the next Open on rrcd1 does not fail,
' restores the cursor, then rethrows the original error.
Rilascia:
        Dim Errore As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Throw Errore
    End Sub

    Private Sub CommandClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub

    Private Sub TraduciFormMe()
        On Error Resume Next

        ' Language codes not listed here fall back to the Italian labels.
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
