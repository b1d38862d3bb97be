' Maintains the TabellaContiSpesoSede table, a list of account ids taken from Conti, through a
' combo box of eligible accounts and a read-only grid of the rows already stored. Choosing an
' account in the combo, or pressing Enter or Tab in it, runs Salvataggio, which inserts the id
' when no row has it yet; Ridimensiona then reloads the grid and the row index saved by Visualizza
' is scrolled back into view. Double-clicking a grid row copies its Id and account into
' C_Autonumber and C_Conto, which Command1 needs before it can delete that row. Button1
' bulk-inserts every qualifying account. ApriDbSede.Errore carries a failed save back to the
' handlers that called Salvataggio.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Syvabex.ModuleTraduzioni

Friend Class ContiSpesoItalia
    ''' <summary>
    ''' Replaced by a fresh command from cs.CreateCommand on every grid reload in Ridimensiona.
    ''' </summary>
    Private Command As New SqlClient.SqlCommand

    Dim StringaExportDataGrid2 As String


    ''' <summary>
    ''' Row index recorded by Visualizza; after a save, delete or bulk insert the grid is rebuilt,
    ''' and this index is used to scroll back to roughly where the user was.
    ''' </summary>
    Private Absolute_Position As Integer

    ''' <summary>
    ''' Account id picked in the combo or read from the opened grid row; C_Autonumber holds that
    ''' row's Id. Both go back to 0 after every successful save or delete attempt.
    ''' </summary>
    Dim C_Conto As Double
    Dim C_Autonumber As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' When IsNt(C_Conto) is true the save is refused and the error flag is raised, so callers skip
    ''' Azzera. Otherwise a keyset, pessimistic recordset is opened on the chosen idconto and AddNew
    ''' runs only at EOF. Example: if 57 is already stored, the existing row is rewritten with 57
    ''' and no duplicate appears.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(C_Conto) Then
            MsgBox(S_MancaConto)
            ApriDbSede.Errore = True
            Exit Sub
        End If

        TblInput = " select * from TabellaContiSpesoSede"
        TblInput = TblInput + " where"
        TblInput = TblInput + " idconto =" & C_Conto
        ' Set after the early exit, so a failure in Open, AddNew or Update jumps to
        ' salvataggioErr, where the recordset is reset so that rrcd1 can be opened again on the
        ' next save.
        On Error GoTo salvataggioErr
        With rrcd1


            Call .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                Call .AddNew()
            End If

            rrcd1.Fields("idconto").Value = C_Conto


            .Update()
            C_Conto = 0
            C_Autonumber = 0

            Call .Close()
        End With

        DataCombo1.Text = ""

        ' From here errors are ignored, so a failed refresh or scroll, such as Absolute_Position
        ' past the last row after a reload, does not mark the save as failed.
        On Error Resume Next

        Call Ridimensiona()
        DataGrid2.FirstDisplayedScrollingRowIndex = (Absolute_Position)
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False

        DataGrid2.Rows(Absolute_Position).Selected = False

        Exit Sub
salvataggioErr:
        ApriDbSede.Errore = True
        ' Open itself may have failed and left the recordset closed; CancelUpdate runs only while
        ' an AddNew or edit is still pending.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' One INSERT ... SELECT copies every account of project 10000001 with IdMastro 1 or 4 that is
    ''' not stored yet. The NOT EXISTS makes a repeat run insert zero rows. No On Error handler is
    ''' active before cn.Execute, so a failing insert raises out of the click handler.
    ''' </summary>
    Private Sub CaricaTutti()

        sql = " INSERT INTO  TabellaContiSpesoSede ("
        sql = sql + vbCrLf + "idconto"

        sql = sql + vbCrLf + ")"


        sql = sql + vbCrLf + "SELECT "

        sql = sql + vbCrLf + "idconto"

        sql = sql + vbCrLf + "FROM Conti"
        sql = sql + vbCrLf + "WHERE"

        sql = sql + vbCrLf + "idProgetto = 10000001"


        sql = sql + vbCrLf + "and (IdMastro = 1 or idMastro=4)"

        sql = sql + vbCrLf + " and not EXISTS (Select idconto FROM TabellaContiSpesoSede where idconto = conti.idconto)"



        cn.Execute(sql)

        DataCombo1.Text = ""

        On Error Resume Next

        Call Ridimensiona()
        DataGrid2.FirstDisplayedScrollingRowIndex = (Absolute_Position)
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False

        DataGrid2.Rows(Absolute_Position).Selected = False

        Exit Sub
salvataggioErr:
        ApriDbSede.Errore = True
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Requires AB_Cancella and acts only when IsNt(C_Autonumber) is false, that is after
    ''' Visualizza has loaded a row. The ids are cleared whether the user answers Yes or No.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        If Not IsNt(C_Autonumber) Then
            If MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                EseguiSqlComm("delete from TabellaContiSpesoSede where Id = " & C_Autonumber)
            End If
            C_Conto = 0
            C_Autonumber = 0

            DataCombo1.Text = ""

            On Error Resume Next

            Call Ridimensiona()

            On Error Resume Next
            DataGrid2.FirstDisplayedScrollingRowIndex = (Absolute_Position)
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False

            ' Unlike the save paths, this selects the row at the old index; after a deletion that
            ' index holds the row that followed the deleted one in name order.
            DataGrid2.Rows(Absolute_Position).Selected = True

        End If


    End Sub

    Private Sub Command2_Click(eventSender As Object, eventArgs As EventArgs) Handles Command2.Click
        ' Reset first because Salvataggio only ever sets the flag to True.
        ApriDbSede.Errore = False
        Call Salvataggio()
        If ApriDbSede.Errore = False Then
            Call Azzera()
        End If

    End Sub

    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Azzera()
        C_Conto = 0
        C_Autonumber = 0

    End Sub

    Private Sub DataCombo1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))

        ' Enter (13) and Tab (9) run the same save as Command2, and nothing happens when no
        ' account has been chosen.
        If Keyascii = 13 Or Keyascii = 9 Then
            If IsNt(C_Conto) Then Exit Sub
            ApriDbSede.Errore = False
            Call Salvataggio()
            If ApriDbSede.Errore = False Then
                Call Azzera()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Committing a selection saves at once, with no separate confirm step; SelectedValue is
    ''' converted implicitly to the Double C_Conto.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        ApriDbSede.Errore = False
        Call Salvataggio()
    End Sub

    Private Sub DataGrid2_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid2.DoubleClick
        Call Visualizza()
        DataCombo1.Focus()
    End Sub

    ''' <summary>
    ''' Every stored row is first marked Sel = 1. The combo lists accounts of project 10000001 whose
    ''' number is not '0', minus the accounts returned by the F_Conto functions, accounts referenced
    ''' in tipoanagrafica, and the IdGruppi/IdMastro pairs below. Because errors are ignored, a
    ''' failed query just leaves the combo or grid empty.
    ''' </summary>
    Private Sub Elenco_TabellaContiSpesoSede_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next

        Call TraduciFormContiSpesoItalia()

        sql = "UPDATE TabellaContiSpesoSede SET Sel = 1"
        cn.Execute(sql)

        sql = "SELECT IdConto,contoreport  + ' ' + NomeConto as nomeconto FROM conti  "

        sql = sql + vbCrLf + " where "

        sql = sql + vbCrLf + " idprogetto = 10000001 and not number = '0' "

        sql = sql + vbCrLf + " and not idconto = " & F_ContoInvii()

        sql = sql + vbCrLf + " and not idconto = " & F_ContoTransfers()

        sql = sql + vbCrLf + " and not idconto = " & F_ContoTransfersDaLoco()

        sql = sql + vbCrLf + " and not idconto = " & F_ContoInviiDaloco()

        sql = sql + vbCrLf + " and not idconto = " & F_ContoInviiTraloco()

        sql = sql + vbCrLf + " and not idconto = " & F_ContoTransfers()

        sql = sql + vbCrLf + " and not exists (select idconto from tipoanagrafica TT where TT.idconto=conti.idconto)"

        ' Example: IdGruppi 'A.3' with IdMastro 3 is excluded, while 'A.3' with IdMastro 2 stays
        ' listed unless the V_vellalor branch removes it.
        sql = sql + vbCrLf + " and not (conti.idgruppi like 'A.%' and idmastro=3)"
        sql = sql + vbCrLf + " and not (conti.idgruppi like 'D.%' and idmastro=3)"
        sql = sql + vbCrLf + " and not (conti.idgruppi like 'E.%' and idmastro=2)"
        ' When V_vellalor is False, IdMastro 2 and 3 are excluded entirely, not only the IdGruppi
        ' cases above.
        If Not V_vellalor Then
            sql = sql + vbCrLf + " and not (  idmastro=2)"
            sql = sql + vbCrLf + " and not (  idmastro=3)"
        End If


        sql = sql + vbCrLf + " order by nomeconto"


        Call CaricaCB(DataCombo1, sql, "nomeconto", "idconto")

        On Error Resume Next

        Call Ridimensiona()

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from an inner join, so stored ids with no match in conti are not shown.
    ''' Sel is cast to Bit so that it reaches the grid as a Boolean column.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next

        TblInput = "SELECT "
        TblInput = TblInput + " TabellaContiSpesoSede.Id,"
        TblInput = TblInput + " contoreport + ' ' + NomeConto as nomeconto, "
        TblInput = TblInput + " Cast (( TabellaContiSpesoSede.Sel) as Bit) As Sel ,"
        TblInput = TblInput + " TabellaContiSpesoSede.IdConto as idconto"

        TblInput = TblInput + " FROM "
        TblInput = TblInput + " TabellaContiSpesoSede inner JOIN  "
        TblInput = TblInput + " conti ON TabellaContiSpesoSede.IdConto = conti.IdConto"

        TblInput = TblInput + " order by"
        TblInput = TblInput + " contoreport + ' ' + NomeConto "


        Apri_Cs()

        Dim mydatatable As New DataTable

        ' Define command and assign source query
        Command = cs.CreateCommand

        Command.CommandText = TblInput


        StringaExportDataGrid2 = Command.CommandText


        ' Clear the DataTable
        mydatatable.Clear()

        ' Load table data using a datareader
        mydatatable.Load(Command.ExecuteReader())

        ' Dispose the command
        Command.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim source1 As New BindingSource(mydatatable, Nothing)


        DataGrid2.ReadOnly = False


        DataGrid2.DataSource = source1
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header is wrapped in DataGridViewAutoFilterColumnHeaderCell again on every
                ' reload.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        With DataGrid2
            .RowTemplate.Height = 19
        End With

        ' Closing here is possible because DataTable.Load has already copied the rows.
        Cs_close(cs, Command)
        DataGrid2.ReadOnly = True


        With DataGrid2

            For i = 0 To .ColumnCount - 1

                .Columns(i).ReadOnly = True
            Next
        End With


        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End With
        DataGrid2.RowTemplate.Height = 18

        On Error Resume Next

        ' Indexes follow the SELECT order: Id, nomeconto, Sel, idconto. Visualizza reads cells by
        ' the names Id, idconto and nomeconto, so renaming those aliases changes what it loads.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 400
        DataGrid2.Columns(2).Width = 50
        DataGrid2.Columns(3).Visible = False


        DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter


        For i = 0 To DataGrid2.Columns.Count - 1

            DataGrid2.Columns(i).ReadOnly = True
        Next

    End Sub

    ''' <summary>
    ''' Records the current row index and loads its Id and account for deletion or display. With no
    ''' current row the errors are ignored and the fields keep their earlier values.
    ''' </summary>
    Private Sub Visualizza()
        If DataGrid2 Is Nothing Then Exit Sub

        On Error Resume Next

        Absolute_Position = DataGrid2.CurrentRow.Index


        With DataGrid2.Rows(DataGrid2.CurrentRow.Index)

            On Error Resume Next
            C_Autonumber = CDbl(.Cells("Id").Value)
            C_Conto = CDbl(.Cells("idconto").Value)


            If Not IsNt(.Cells("nomeconto").Value) Then DataCombo1.Text = CStr(.Cells("nomeconto").Value)


        End With

    End Sub

    Private Sub Elenco_ContiBadge_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next


        Call Back_Form()


    End Sub

    ''' <summary>
    ''' CaricaTutti refreshes the grid itself after inserting.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If MsgBox(S_Ask_SelectAll, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            CaricaTutti()
        End If
    End Sub

    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        ' RowTemplate.Height applies only to rows created afterwards, not to rows already shown.
        If eventArgs.KeyCode = Keys.F12 Then
            With DataGrid2
                .RowTemplate.Height = 18
            End With


            Exit Sub

        End If

    End Sub

    Private Sub TraduciFormContiSpesoItalia()

        On Error Resume Next

        ' Any language code other than EN, ES, PO or FR, including an empty one, gets the Italian
        ' label with the English title.
        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Account"
                Label21.Text = "Management of Italian Costs Items"

            Case "ES"

                Label1.Text = "Cuenta"
                Label21.Text = "Gestión de partidas de costes italianas."

            Case "PO"

                Label1.Text = "Conta"
                Label21.Text = "Gestão de Itens de Custo Italianos"

            Case "FR"

                Label1.Text = "Compte"
                Label21.Text = "Gestion des postes de coûts italiens"

            Case Else

                Label1.Text = "Conto"
                Label21.Text = "Management of Italian Costs Items"

        End Select


    End Sub

End Class
