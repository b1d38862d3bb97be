' Lets the user mark project accounts as having a fixed quota and see which ones are marked, using
' the contiforfait table together with conti and progetti. Choosing a project reloads the account
' list and filters the grid. Committing an account saves it after confirmation: it inserts a new
' contiforfait row, or updates the row last double-clicked in the grid. The form-level ids
' C_Progetto, C_Conto and C_Riga carry the current selection between handlers, and Azzera sets
' them back to 0. Ridimensiona rebuilds the grid after every change, filtering on whichever ids
' are set.
Option Strict Off
Option Explicit On
Friend Class InsContiQuotaFissa
    Inherits System.Windows.Forms.Form
    Dim C_Conto As Double
    Dim Command01 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Scroll offset and row index saved on double-click, so Ridimensiona can select the same row
    ''' again after reloading.
    ''' </summary>
    Dim PosDgv1, PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim C_Riga As Double
    Dim C_Progetto As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Removes the fixed-quota mark from the row last double-clicked, after asking the user to
    ''' confirm.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If Not AbilitazioneUtente.AB_Cancella Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If IsNt(C_Progetto) Or IsNt(C_Riga) Then Exit Sub
        If MsgBox(S_Delete(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Azzera()
            Exit Sub
        End If
        On Error Resume Next
        TblInput = "select * from contiforfait  where idautonumber=" & C_Riga
        ' The row is deleted only when it has no forfait quota; when quotaforfait is nonzero the
        ' next statement keeps the row and only sets quotafissa to 0.
        EseguiSqlComm("delete from contiforfait where idautonumber=" & C_Riga & " and (quotaforfait=0 or quotaforfait is null)")
        EseguiSqlComm("update  contiforfait set quotafissa =0 where  idautonumber=" & C_Riga & " and (quotaforfait<>0)")
        ' Azzera clears every id, so the grid reloads with no project or account filter.
        Azzera()
        Ridimensiona()
    End Sub


    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Azzera()
        ' Zero is the "nothing selected" state: with C_Riga at 0 Salvataggio inserts a new row,
        ' and Ridimensiona adds no filter for a zero project or account id.
        C_Progetto = 0 : C_Conto = 0 : C_Riga = 0
        ' Refills the account list with accounts from every project, skipping those whose idchiave
        ' ends in ".0". The display text is nomeconto, a space, then contoreport, the same format
        ' DataGrid1_DoubleClick writes into Conto.Text.
        Call CaricaCB(Conto, "select conti.idconto as idconto, titolobreve ,  nomeconto+' '+contoreport as nomeconto,contoreport,idprogetto from conti inner join progetti on conti.idprogetto = progetti.id  where not conti.idchiave like '%.0' order by idprogetto,contoreport", "nomeconto", "idconto")
        On Error Resume Next
        Conto.Text = ""
        Progetto.Text = ""
    End Sub

    Private Sub Conto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Conto.SelectionChangeCommitted
        If Conto.SelectedValue Is Nothing Then Exit Sub

        C_Conto = Conto.SelectedValue
        Conto.Text = Conto.GetItemText(Conto.SelectedItem)
        If IsNt(C_Conto) Then Exit Sub

        ' Errore is set only by the error handler in Salvataggio. When it is set, the form is not
        ' reset, so the user keeps the current selection. If Salvataggio exits early (no project,
        ' or the user answers No), the form is still reset.
        Errore = False
        Salvataggio()
        If Errore = True Then Exit Sub

        Azzera()
        Ridimensiona()
    End Sub

    Private Sub Conto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Conto.KeyPress
        ' Keys.Return and Keys.Tab have the same codes as the Enter and Tab characters, so only
        ' those two keys save. The saved account is the C_Conto stored by the last committed
        ' selection.
        If Asc(e.KeyChar) <> System.Windows.Forms.Keys.Return And Asc(e.KeyChar) <> System.Windows.Forms.Keys.Tab Then Exit Sub
        If IsNt(C_Conto) Then Exit Sub

        Errore = False
        Salvataggio()
        If Errore = True Then Exit Sub

        Azzera()
        Ridimensiona()
    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        On Error Resume Next
        ' Setting C_Riga makes the next Salvataggio update this row instead of adding a new one.
        ' The cell names match the columns selected in Ridimensiona.
        C_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value

        Conto.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("nomeconto").Value & " " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("contoreport").Value

        Progetto.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("titolobreve").Value
        C_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
    End Sub
    Private Sub InsContiQuotaFissa_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormInsContiQuotaFissa()

        On Error Resume Next
        ' Only projects that are not closed, meaning chiuso is 0 or null, are offered at startup.
        Call CaricaCB(Progetto, "select id,titolobreve FROM progetti  where chiuso=0 or chiuso is null  order by titolobreve ", "titolobreve", "id")

        On Error Resume Next
        ' All ids are still 0 here, so the first load shows every marked account.
        Ridimensiona()

    End Sub

    Private Sub Ridimensiona()

        On Error Resume Next
        TblInput = "select "
        TblInput = TblInput & " contiforfait.IDAutonumber,"
        TblInput = TblInput & " progetti.titolobreve,"
        TblInput = TblInput & " conti.contoreport,"
        TblInput = TblInput & " conti.nomeconto,"
        TblInput = TblInput & " contiforfait.IDconto,"
        TblInput = TblInput & " conti.IDprogetto"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " contiforfait"
        TblInput = TblInput & " inner join conti "
        TblInput = TblInput & " on contiforfait.idconto = conti.idconto"
        TblInput = TblInput & " inner join progetti"
        TblInput = TblInput & " on progetti.id = conti.idprogetto"
        ' Only rows whose quotafissa is nonzero are listed. Salvataggio writes -1 and Command1
        ' writes 0.
        TblInput = TblInput & " where quotafissa <>0 "

        If Not IsNt(C_Progetto) Then
            ' The filters are added only for ids that are set. For example, with C_Progetto = 7
            ' and C_Conto = 0, only "and idprogetto = 7" is added.
            TblInput = TblInput & " and idprogetto = " & C_Progetto
        End If

        If Not IsNt(C_Conto) Then
            TblInput = TblInput & " and contiforfait.idconto=" & C_Conto
        End If

        On Error Resume Next

        ' Runs on the columns left from the previous binding, before the grid is bound again.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        TblInput = TblInput & " order by "
        TblInput = TblInput & " progetti.titolobreve,"
        TblInput = TblInput & " conti.contoreport"

        ' controlla la connessione al database


        Apri_Cs()

        Elenco = New DataTable
        Command01 = cs.CreateCommand()
        Command01.CommandText = TblInput
        ' Keeps the exact query text behind the grid.
        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim BindingSource1 As New BindingSource(Elenco, Nothing)




        DataGrid1.ReadOnly = False


        'inizio modifiche per datagridview
        DataGrid1.DataSource = BindingSource1
        If Not (DataGrid1.DataSource Is Nothing) Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header is replaced by an auto-filter header cell that wraps the original
                ' one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        DataGrid1.ReadOnly = True

        ' Column positions follow the select list: 0 IDAutonumber, 1 titolobreve, 2 contoreport, 3
        ' nomeconto, 4 IDconto, 5 IDprogetto. The three id columns are hidden. If the select list
        ' is reordered, these indexes must change too.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 300
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(3).Width = 250
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Selects the row saved by the last double-click again. Errors are skipped if that row no
        ' longer exists, for example after a delete.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If

    End Sub

    Private Sub Salvataggio()
        ' A project is required, but it is never written. Only idconto is stored, and the grid
        ' reaches the project through conti.idprogetto.
        If IsNt(C_Progetto) Or IsNt(C_Conto) Then Exit Sub
        If MsgBox(S_Salvo(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Azzera()
            Exit Sub
        End If

        If IsNt(C_Riga) Then
            TblInput = "select * from contiforfait"
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            ' New rows start with a forfait quota of 0, so Command1 later deletes them outright
            ' instead of only clearing quotafissa.
            rrcd1.Fields("quotaForfait").Value = 0
        Else
            TblInput = "select * from contiforfait  where idautonumber=" & C_Riga
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If
        ' Errors raised before this point, while opening the recordset, are not handled by the
        ' Errore label below.
        On Error GoTo Errore
        rrcd1.Fields("idconto").Value = C_Conto
        ' Any nonzero value makes the row pass the quotafissa <> 0 filter in Ridimensiona.
        rrcd1.Fields("quotafissa").Value = -1

        rrcd1.Update()
        On Error Resume Next
        On Error Resume Next
        On Error Resume Next
        Ridimensiona()
        Call Close_rrcd()
        Exit Sub
Errore: Errore = True
        MsgBox(Err.Description)
        ' Resume Next continues after the failed statement, so the grid is still reloaded and the
        ' recordset closed. Errore tells the caller not to reset the form.
        Resume Next
    End Sub

    Private Sub InsContiQuotaFissa_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()

    End Sub

    Private Sub Progetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Progetto.SelectionChangeCommitted
        If Progetto.SelectedValue Is Nothing Then Exit Sub

        C_Progetto = Progetto.SelectedValue
        Progetto.Text = Progetto.GetItemText(Progetto.SelectedItem)

        If Not IsNt(C_Progetto) Then

            ' Limits the account list to the chosen project, then reloads the grid filtered by
            ' that project.
            sql = "select conti.idconto as idconto,  nomeconto+' '+contoreport as nomeconto from conti   where  idprogetto = " & C_Progetto & " order by nomeconto+' '+contoreport"
            Call CaricaCB(Conto, sql, "nomeconto", "idconto")
            Call Ridimensiona()
        End If
        Conto.Focus()
    End Sub
    Private Sub Progetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Progetto.KeyUp


        ' Shift is a Boolean, so comparing it to 0 means "Shift not held". Delete clears only the
        ' project filter; C_Conto keeps its value.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query here never contains "where", so " where " is always added.
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If

            ' F8 lists the open projects whose title contains the typed text. The text goes
            ' through Controlla_Likestringa before it is placed inside the LIKE pattern.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((Progetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(Progetto, sql, "titolobreve", "id")
            On Error Resume Next
            On Error Resume Next
            On Error Resume Next
            ' Puts back the title of the project that is currently selected and selects all of it,
            ' so typing replaces it.
            Progetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With Progetto
                .Select(0, Len(.Text))
            End With
        End If


        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' F9 lists every project, closed ones included, with no text filter.
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(Progetto, sql, "titolobreve", "id")
            On Error Resume Next
            On Error Resume Next
            On Error Resume Next
            Progetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With Progetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub


        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F12
                ' Sets rows back to the same 19-pixel height that Ridimensiona uses.
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            Case Else
        End Select

    End Sub

    Private Sub TraduciFormInsContiQuotaFissa()
        On Error Resume Next
        ' Id_LinguaClient chooses the label language, and any code not listed falls back to
        ' Italian.
        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Project"
                Label21.Text = "Accounts Fixed Budget"
                Label3.Text = "Account"

            Case "ES"
                Label1.Text = "Proyecto"
                Label21.Text = "Cuentas Fijo Presupuesto"
                Label3.Text = "Cuenta"

            Case "PO"
                Label1.Text = "Projeto"
                Label21.Text = "Contas Fixo Orçamento"
                Label3.Text = "Conta"

            Case "FR"
                Label1.Text = "Projet"
                Label21.Text = "Comptes fixe Budget"
                Label3.Text = "Compte"

            Case Else
                Label1.Text = "Progetto"
                Label21.Text = "Conti Budget Fisso"
                Label3.Text = "Conto"

        End Select
    End Sub

End Class
