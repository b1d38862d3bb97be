' Form for keeping the contiforfait rows, a forfait quota for each account, for the accounts of a
' chosen project. Picking a project loads its accounts into Conto and filters the grid through
' Ridimensiona. Picking an account moves focus to quotaForfait, whose Enter handler looks up any
' stored row for that account. Enter or Tab in quotaForfait saves through Salvataggio, which
' inserts or updates depending on C_Riga; an empty quota deletes the row instead. The three C_
' fields hold the current selection shared by all handlers, and Azzera clears them after each save
' or delete so the next save starts as an insert.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.SqlClient
Friend Class InsContiForfait
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Ids of the selected account, the edited contiforfait row (its IdAutonumber) and the selected
    ''' project. Azzera resets all three to zero, and an empty C_Riga makes Salvataggio add a new
    ''' row rather than update one.
    ''' </summary>
    Dim C_Conto As Double
    Dim C_Riga As Double
    Dim C_Progetto As Double


    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' Scroll position and current row index of the grid, captured on double-click.
    ''' </summary>
    Dim PosDgv1 As Integer, PosStart1 As Integer
    ''' <summary>
    ''' Text of the last grid query, set in Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    Dim WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Deletes the row loaded by double-click after a Yes/No prompt (4 + 32 gives Yes/No buttons
    ''' with a question icon), then clears the selection and reloads the grid.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNothing.IsNt(C_Riga) Then Exit Sub
        If MsgBox(S_Delete, 4 + 32) = MsgBoxResult.No Then Exit Sub
        sql = "delete from contiforfait  where idautonumber=" & C_Riga
        EseguiSqlComm(sql)
        Azzera()
        Ridimensiona()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Clearing C_Riga matters: without it the next save would overwrite the row loaded earlier.
    ''' The quota placeholder uses a comma as decimal separator.
    ''' </summary>
    Private Sub Azzera()
        C_Progetto = 0
        C_Conto = 0
        C_Riga = 0

        ' The ids are cleared before error suppression starts; failures in the control resets
        ' below are ignored.
        On Error Resume Next

        Conto.Text = "Seleziona"

        Progetto.Text = "Seleziona"

        quotaForfait.Text = "0,00"
    End Sub

    ''' <summary>
    ''' Stores the chosen account id and moves focus to quotaForfait, which runs QuotaForfait_Enter
    ''' to load any quota already stored for this account.
    ''' </summary>
    Private Sub Conto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Conto.SelectionChangeCommitted


        If Conto.SelectedValue Is Nothing Then Exit Sub
        C_Conto = Conto.SelectedValue

        Conto.Text = Conto.GetItemText(Conto.SelectedItem)


        quotaForfait.Focus()
    End Sub

    ''' <summary>
    ''' Loads the double-clicked row into the editor; its IdAutonumber becomes C_Riga, so the next
    ''' save updates that row instead of adding one.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then


            Exit Sub
        End If

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        C_Riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value


        ' Account text is rebuilt as name plus report code, the same format the Conto list uses in
        ' Progetto_SelectionChangeCommitted.
        Conto.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("nomeconto").Value & " " & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("ContoReport").Value

        Progetto.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("titolobreve").Value

        C_Progetto = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        C_Conto = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idconto").Value

        quotaForfait.Text = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("quotaForfait").Value

        quotaForfait.Focus()
    End Sub

    ''' <summary>
    ''' Sets the interface language, fills the project list with every project, and shows the
    ''' unfiltered grid, since C_Progetto is still zero here.
    ''' </summary>
    Private Sub InsContiForfait_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        TraduciFormInsContiForfait()

        '//// Carica Progetti
        sql = "Select id,titolobreve from progetti"
        sql = sql & vbCrLf & "    order by titolobreve"
        CaricaCB(Progetto, sql, "titolobreve", "id")

        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from contiforfait joined to its account and project. Only rows with
    ''' quotafissa = 0 are shown, which is the value Salvataggio writes. When a project is selected,
    ''' the rows are also limited to that project.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        TblInput = "select "

        TblInput = TblInput + " contiforfait.IDAutonumber,"
        TblInput = TblInput + " progetti.titolobreve,"
        TblInput = TblInput + " conti.contoreport,"
        TblInput = TblInput + " conti.nomeconto,"
        TblInput = TblInput + " contiforfait.QuotaForfait,"
        TblInput = TblInput + " contiforfait.IDconto,"
        TblInput = TblInput + " conti.IDprogetto"
        TblInput = TblInput + " FROM "
        TblInput = TblInput + " contiforfait"
        TblInput = TblInput + " inner join conti "
        TblInput = TblInput + " on contiforfait.idconto = conti.idconto"
        TblInput = TblInput + " inner join progetti"
        TblInput = TblInput + " on progetti.id = conti.idprogetto"
        TblInput = TblInput + " where quotafissa =0 "
        If Not IsNothing.IsNt(C_Progetto) Then
            TblInput = TblInput & " and idprogetto = " & C_Progetto
        End If

        TblInput = TblInput + " order by "
        TblInput = TblInput + " progetti.titolobreve,"
        TblInput = TblInput + " conti.contoreport"

        ' Apri_Cs opens the shared connection cs used for the command, and Cs_close releases it
        ' once Elenco holds the data.
        Apri_Cs()

        Elenco = New DataTable()
        With Command01
            Command01 = cs.CreateCommand()
            Command01.CommandText = TblInput
        End With
        StringaExportDataGrid1 = Command01.CommandText


        Elenco.Clear()
        ' Loading the reader into a DataTable copies the rows, so the grid keeps them after the
        ' connection is closed.
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        With DataGrid1
            If .DataSource Is Nothing = False Then
                For Each column As DataGridViewColumn In .Columns
                    ' Each header is wrapped in an auto-filter header cell, letting the user
                    ' filter the grid by the values in a column.
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)

                Next
            End If

        End With

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        ' The grid becomes read-only after binding; edits go only through the Progetto, Conto and
        ' quotaForfait controls.
        DataGrid1.ReadOnly = True
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True 'edit campi
        Next i

        ' Column indexes follow the select order: 0 IDAutonumber, 5 IDconto and 6 IDprogetto are
        ' hidden, and 4 QuotaForfait is right-aligned below.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 250
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(3).Width = 200
        DataGrid1.Columns(4).Width = 100
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(6).Visible = False

        DataGrid1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

    End Sub



    ''' <summary>
    ''' Writes the quota for C_Conto through a keyset ADO recordset with pessimistic locking on cn.
    ''' With C_Riga empty it adds a new row; otherwise it opens that row by IdAutonumber and
    ''' overwrites it. Nothing is saved unless project, account and quota are all set, and answering
    ''' No clears the selection instead.
    ''' </summary>
    Private Sub Salvataggio()

        If IsNothing.IsNt(C_Progetto) = True Or IsNothing.IsNt(C_Conto) = True Or IsNothing.IsNt(quotaForfait.Text) = True Then Exit Sub

        If MsgBox(S_Salvo, 4 + 32) = MsgBoxResult.No Then
            Azzera()
            Exit Sub
        End If

        If IsNothing.IsNt(C_Riga) Then
            TblInput = "select * from contiforfait"
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else

            TblInput = "select * from contiforfait  where idautonumber=" & C_Riga
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        End If

        ' Only the account id is stored; the grid reaches the project through conti.idprogetto.
        rrcd1.Fields("idconto").Value = C_Conto
        rrcd1.Fields("quotaForfait").Value = quotaForfait.Text
        ' QuotaFissa 0 keeps the saved row inside the filter used by Ridimensiona.
        rrcd1.Fields("QuotaFissa").Value = 0
        Cn_rrcd1Update(rrcd1)
        Close_rrcd()

    End Sub

    ''' <summary>
    ''' Errors from Back_Form are ignored when the form closes.
    ''' </summary>
    Private Sub InsContiForfait_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next

        Back_Form()
    End Sub

    ''' <summary>
    ''' Reloads the account list with only this project's accounts, each labelled name plus report
    ''' code, and filters the grid to the project before moving focus to Conto.
    ''' </summary>
    Private Sub Progetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles Progetto.SelectionChangeCommitted

        If Progetto.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = Progetto.SelectedValue
        Progetto.Text = Progetto.GetItemText(Progetto.SelectedItem)
        If Not IsNothing.IsNt(C_Progetto) Then

            sql = "select conti.idconto as idconto, " & " nomeconto+' '+contoreport as nomeconto from conti" & "   where  idprogetto = " & C_Progetto & " order by nomeconto+' '+contoreport"
            CaricaCB(Conto, sql, "nomeconto", "idconto")
            Ridimensiona()
        End If
        Conto.Focus()

    End Sub


    ''' <summary>
    ''' Delete with no modifier clears only the project id. F8 narrows the list to open projects
    ''' whose title contains the typed text, and F9 restores the full list. In both list cases the
    ''' text is reset to the title of C_Progetto and selected.
    ''' </summary>
    Private Sub Progetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Progetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim KeyShift As Short = eventArgs.Shift
        Dim i As Integer
        If KeyCode = System.Windows.Forms.Keys.Delete And KeyShift = 0 Then
            C_Progetto = 0
        End If
        'F8
        If KeyCode = System.Windows.Forms.Keys.F8 And KeyShift = 0 Then
            sql = "Select id,titolobreve from progetti"
            i = InStr(1, sql, "where")
            If i = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf + " and "
            End If

            ' The typed text passes through Controlla_Likestringa and is wrapped in % on both
            ' sides, so it matches anywhere in titolobreve; for example abc, if left unchanged,
            ' gives like '%abc%'.
            sql = sql & vbCrLf + " titolobreve like '%" & Controlla_Likestringa((Progetto.Text)) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(Progetto, sql, "titolobreve", "id")

            Progetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

            With Progetto
                .Select(0, Len(.Text))
            End With

        End If
        'F9 stringa vuota
        If KeyCode = System.Windows.Forms.Keys.F9 And KeyShift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(Progetto, sql, "titolobreve", "id")

            Progetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With Progetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    ''' <summary>
    ''' When an account is selected, reloads the grid and scans it for rows with that idconto. A
    ''' match sets C_Riga and shows the stored quota, so the next save becomes an update. If several
    ''' rows match, the last one read wins.
    ''' </summary>
    Private Sub QuotaForfait_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles quotaForfait.Enter
        If Not IsNothing.IsNt(C_Conto) Then
            Ridimensiona()
            If Not IsNothing.IsNt(DataGrid1.Rows.Count) Then
                On Error Resume Next

                For Each Riga As DataGridViewRow In DataGrid1.Rows
                    If Riga.Cells("idconto").Value = C_Conto Then
                        C_Riga = Riga.Cells("IdAutonumber").Value
                        quotaForfait.Text = Riga.Cells("quotaForfait").Value
                    End If
                Next
            End If

        End If

        With quotaForfait

            ' Selecting all of the text lets the next keystrokes replace the quota.
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) commits the value. A non-empty value goes through ControllaVirgola, is
    ''' formatted to two decimals and is then saved; for example 150 exceeds 100 and is replaced by
    ''' 0,00 first. An empty value deletes the row held in C_Riga.
    ''' </summary>
    Private Sub QuotaForfait_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles quotaForfait.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNothing.IsNt(quotaForfait.Text) Then
                Dim Testo As String = quotaForfait.Text
                Call ControllaVirgola(Testo)
                quotaForfait.Text = FormatNumber(Testo, 2)
                If CDbl(quotaForfait.Text) > 100 Then
                    quotaForfait.Text = "0,00"
                End If

                ' Errore is cleared before saving; the selection is reset and the grid reloaded
                ' only if it is still False afterwards.
                Errore = False


                Salvataggio()
                If Errore = False Then
                    Azzera()
                    Ridimensiona()
                End If
            Else
                If Not IsNothing.IsNt(C_Riga) Then
                    On Error Resume Next
                    EseguiSqlComm("delete from contiforfait where idautonumber = " & C_Riga)
                    Azzera()
                    Ridimensiona()

                End If

            End If
        End If

        ' Writes the key back unchanged; Handled is set only for a zero key code.
        eventArgs.KeyChar = Chr(KeyAscii) : If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' A non-empty language choice hides the combo and relabels the form.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            TraduciFormInsContiForfait()
        End If
    End Sub

    ''' <summary>
    ''' Fills the language choices, shows the value returned by F_Lingua and selects its text.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
        End With

        With ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab applies the typed language the same way a list selection does.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormInsContiForfait()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii) : If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


    ''' <summary>
    ''' F12 resets every row to the 19-pixel height that Ridimensiona sets on the row template.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode


        On Error Resume Next

        If DataGrid1 Is Nothing = True Then Exit Sub

        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub


    ''' <summary>
    ''' Sets the captions from Id_LinguaClient; any code other than EN, ES, PO or FR, including an
    ''' empty one, gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormInsContiForfait()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                C_babel.Text = "Rate - Forfait"
                Label1.Text = "Project"
                Label21.Text = "Accounts FORFAIT"
                Label3.Text = "Account"

            Case "ES"
                C_babel.Text = "% - Forfait"
                Label1.Text = "Proyecto"
                Label21.Text = "Cuentas FORFAIT"
                Label3.Text = "Cuenta"

            Case "PO"
                C_babel.Text = "Forfait"
                Label1.Text = "Projeto"
                Label21.Text = "Contas FORFAIT"
                Label3.Text = "Conta"
            Case "FR"
                C_babel.Text = "Forfait"
                Label1.Text = "Projet"
                Label21.Text = "Comptes FORFAIT"
                Label3.Text = "Compte"
            Case Else
                C_babel.Text = "Quota Forfait"
                Label1.Text = "Progetto"
                Label21.Text = "Conti Forfait"
                Label3.Text = "Conto"
        End Select
    End Sub

End Class
