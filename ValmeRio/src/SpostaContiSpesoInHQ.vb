' Lists the accounts in TabellaContiSpesoSede with what each has spent, and moves the
' PartitaDoppia transactions of one chosen office onto IdSedeAmm = 1 with Loco = 0. Load ticks
' every account, fills DataCombo1 with offices that still have a balance on those accounts, and
' calls Ridimensiona to bind DataGrid2. Ticking a Sel cell writes straight to
' TabellaContiSpesoSede, and Command2 uses those ticks in its UPDATE. C_Sede is the state shared
' by the combo, the grid filter, the update and the double-click hand-off to MovimentiFiltri_Pd.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.ComponentModel


Friend Class SpostaContiSpesoInHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recreated from cs on each Ridimensiona call and disposed once the reader has been loaded.
    ''' </summary>
    Dim Command As New SqlCommand
    ''' <summary>
    ''' Holds the text of the last query that filled DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Set on double-click to the index of the row that was opened.
    ''' </summary>
    Dim Absolute_Position As Integer
    ''' <summary>
    ''' First visible row, saved before a Sel write so the scroll position can be put back
    ''' afterwards.
    ''' </summary>
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Index of the clicked row, saved so that the same row can be selected again after the write.
    ''' </summary>
    Dim PosDgv2 As Integer
    ''' <summary>
    ''' Selected office id. Azzera sets it to 0 for "no office", and Ridimensiona then widens the
    ''' grid to every office above 1.
    ''' </summary>
    Dim C_Sede As Double


    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Needs an office. Otherwise focus goes back to the combo and nothing is written.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNothing.IsNt(C_Sede) Then
            DataCombo1.Focus()
            Exit Sub
        End If
        ' Every row of a qualifying transaction is moved, not only the rows on ticked accounts,
        ' because the EXISTS only checks that the transaction (same NumeroTransazione and IdSede)
        ' has at least one row on an account with Sel = 1.
        sql = " UPDATE PartitaDoppia set Loco = 0, IdSedeAmm = 1"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (Select NumeroTransazione "
        sql = sql & vbCrLf & " From Partitadoppia P"
        sql = sql & vbCrLf & " INNER JOIN TabellaContiSpesoSede TCS ON TCS.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE numeroTransazione = Partitadoppia.numeroTransazione"
        sql = sql & vbCrLf & " AND IdSede=partitadoppia.idSede"
        sql = sql & vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " AND TCS.Sel=1)"
        ' Limits the move to the chosen office, to rows after the balance date and to rows outside
        ' project 10000001.
        sql = sql & vbCrLf & " AND IdSedeAmm=" & C_Sede & ""
        sql = sql & vbCrLf & " AND DataTransazione >" & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        ' Skips any transaction with a row on an account whose IdGruppi ends in ".2". For example,
        ' transaction 500 with one row on a ticked account and one row on an account in group
        ' "1.2" is left untouched.
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT BB.NumeroTransazione"
        sql = sql & vbCrLf & "  FROM   partitadoppia AS BB "
        sql = sql & vbCrLf & "  INNER JOIN  conti AS CC ON BB.IDConto = CC.IdConto "
        sql = sql & vbCrLf & "  WHERE (BB.NumeroTransazione = Partitadoppia.NumeroTransazione) "
        sql = sql & vbCrLf & "  AND (BB.IdSede = Partitadoppia.IdSede) "
        sql = sql & vbCrLf & "  AND not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & "  AND (IdSedeAmm=" & C_Sede & ")"
        sql = sql & vbCrLf & "  AND (CC.IdGruppi like '%.2')))"
        cn.Execute(sql)
        ' Rebuilds the grid and the combo, because the office just moved may no longer have a
        ' balance.
        Azzera()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Ridimensiona runs before C_Sede is reset, so the grid still shows the old office's totals
    ''' after the move. The combo is then reloaded and its text looked up for id 0.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        Ridimensiona()
        C_Sede = 0
        sql = "SELECT ES.IdSede,Città "
        sql = sql & vbCrLf & " FROM ElencoSedi ES "
        sql = sql & vbCrLf & " Inner JOIN Partitadoppia P ON Es.IdSede = P.IdSedeAmm"
        sql = sql & vbCrLf & " where "
        ' Office 1 is left out, since it is the target of the move.
        sql = sql & vbCrLf & " ES.idSede > 1 "
        sql = sql & vbCrLf & " and DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " AND EXISTS (Select P.IdConto "
        sql = sql & vbCrLf & " From Partitadoppia P"
        sql = sql & vbCrLf & " INNER JOIN TabellaContiSpesoSede TCS ON TCS.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " AND IdSedeAmm = ES.IdSede"
        sql = sql & vbCrLf & " )"
        ' Keeps only offices whose deposits minus withdrawals on the listed accounts is nonzero.
        ' This sum has no date or Sel filter, unlike the outer rows. The join to Partitadoppia
        ' repeats each office once per row, and the GROUP BY folds them back to one entry per
        ' office.
        sql = sql & vbCrLf & " AND (Select Sum(EuroDepositi-Europrelievi) "
        sql = sql & vbCrLf & " From Partitadoppia P1"
        sql = sql & vbCrLf & " Where Exists (SELECT idConto FROM TabellaContiSpesoSede TCS WHERE TCS.IdConto = P1.IdConto)"
        sql = sql & vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " AND IdSedeAmm = ES.IdSede"
        sql = sql & vbCrLf & " ) <>0"
        sql = sql & vbCrLf & " and DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " ES.IdSede,Città"
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Città"
        CaricaCB(DataCombo1, sql, "Città", "idSede")

        DataCombo1.Text = CaricaValore("Elencosedi", "Città", "IdSede", C_Sede)
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Enter (13) or Tab (9) jumps to the move button, but only once an office has been chosen.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNothing.IsNt(C_Sede) Then Exit Sub
            Command2.Focus()
        End If
    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(
    ByVal sender As System.Object,
    ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted

        ' Nothing is selected, for example when the list is empty, so C_Sede keeps its value.
        If DataCombo1.SelectedValue Is Nothing Then Return

        ' Option Strict Off lets the object value convert to Double implicitly.
        C_Sede = Me.DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        ' Re-runs the grid query so that Spent reflects the new office.
        Ridimensiona()
        Errore = False
        Command2.Focus()
    End Sub

    ''' <summary>
    ''' Acts only on the "sel" column. Each click is written to the database at once, by row ID,
    ''' without reloading the grid.
    ''' </summary>
    Private Sub DataGrid2_CellMouseClick(
       ByVal sender As Object,
       ByVal e As DataGridViewCellMouseEventArgs) _
       Handles DataGrid2.CellMouseClick
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        If IsNothing.IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        Dim ColName2 As String = DataGrid2.Columns.Item(e.ColumnIndex).Name

        Select Case LCase(ColName2)
            Case "sel"
                Dim Sel As Integer = ControllaCheckCell(DataGrid2, e.ColumnIndex)
                ' A negative result from ControllaCheckCell is stored as 1.
                If Sel < 0 Then Sel = 1
                PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
                PosDgv2 = DataGrid2.CurrentRow.Index
                sql = "update TabellaContiSpesoSede set Sel = " & Sel
                ' ID is the hidden column 0 that Ridimensiona binds.
                sql = sql & vbCrLf & " where  ID=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
                cn.Execute(sql)
                On Error Resume Next
                ' Restores the saved scroll position and moves the selection from the top row back
                ' to the clicked row.
                If Not (IsNothing.IsNt(PosDgv2)) Then
                    DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
                    DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
                    DataGrid2.Rows(0).Selected = False
                    DataGrid2.Rows(PosDgv2).Selected = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Opens the movements of the double-clicked account through MovimentiFiltri_Pd, passing the
    ''' account, the office and a zero currency through shared variables.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick

        If IsNothing.IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        ' idconto is the hidden column 4. An empty value aborts before any shared state is
        ' changed.
        If Not (IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value)) Then
            Id_conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        Else
            Exit Sub
        End If

        Id_SedeAmm = 0
        If Not (IsNothing.IsNt(C_Sede)) Then
            Id_SedeAmm = C_Sede
        End If
        Id_Valuta = 0

        If Not (IsNothing.IsNt(Id_conto)) Then
            sql = " SELECT  * "
            sql = sql & vbCrLf & "  FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & "  WHERE ( IDConto=" & Id_conto & ") "
            ' The record set is opened only to check that the account exists, and it is closed on
            ' both paths. A missing account clears Id_conto and Id_SedeAmm again.
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                MsgBox(S_NoRcd, MsgBoxStyle.OkOnly)
                Id_conto = 0
                Id_SedeAmm = 0
                rrcd0.Close()
                Exit Sub
            End If
            rrcd0.Close()
            Absolute_Position = DataGrid2.CurrentRow.Index
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Presets the filter form's start date and checkboxes before it is loaded.
            MovimentiFiltri_Pd.DataInizio.Text = Id_DataEsercizio
            MovimentiFiltri_Pd.CheckBox2.CheckState = CheckState.Checked
            MovimentiFiltri_Pd.CheckBox3.CheckState = CheckState.Checked
            MovimentiFiltri_Pd.Check1.CheckState = CheckState.Checked
            MovimentiFiltri_Pd.Check2.CheckState = CheckState.Unchecked

            ' Ripeti is set and this form is hidden rather than closed, so its grid and C_Sede
            ' survive until the filter form returns.
            LoadForm("MovimentiFiltri_Pd", True)
            Ripeti = True
            Me.Hide()
            Cursor = System.Windows.Forms.Cursors.Default
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub SpostaContiSpesoInHQ_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        TraduciFormContiSpesoItalia()
        ' Every account starts ticked each time the form opens, whatever was left from the
        ' previous session.
        sql = "UPDATE TabellaContiSpesoSede SET Sel = 1"
        cn.Execute(sql)
        ' Preselects the user's own office. The combo text is looked up from ElencoSedi even when
        ' that office is not in the filtered list.
        C_Sede = Id_sede
        sql = "SELECT ES.IdSede,Città "
        sql = sql & vbCrLf & " FROM ElencoSedi ES "
        sql = sql & vbCrLf & " Inner JOIN Partitadoppia P ON Es.IdSede = P.IdSedeAmm"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ES.idSede > 1 "
        sql = sql & vbCrLf & " and DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " AND EXISTS (Select P.IdConto "
        sql = sql & vbCrLf & " From Partitadoppia P"
        sql = sql & vbCrLf & " INNER JOIN TabellaContiSpesoSede TCS ON TCS.IdConto = P.IdConto"
        sql = sql & vbCrLf & " WHERE not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " AND IdSedeAmm = ES.IdSede"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " AND (Select Sum(EuroDepositi-Europrelievi) "
        sql = sql & vbCrLf & " From Partitadoppia P1"
        sql = sql & vbCrLf & " Where Exists (SELECT idConto FROM TabellaContiSpesoSede TCS WHERE TCS.IdConto = P1.IdConto)"
        sql = sql & vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " AND IdSedeAmm = ES.IdSede"
        sql = sql & vbCrLf & " ) <>0"
        sql = sql & vbCrLf & " and DataTransazione > " & StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " ES.IdSede,Città"
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Città"
        CaricaCB(DataCombo1, sql, "Città", "idSede")

        DataCombo1.Text = CaricaValore("Elencosedi", "Città", "IdSede", C_Sede)
        ' Runs after C_Sede is set, so the first grid is already filtered by that office.
        Ridimensiona()
    End Sub


    Private Sub SpostaContiSpesoInHQ_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Back_Form runs on every close, including the close from Command4.
        Back_Form()

    End Sub
    ''' <summary>
    ''' Rebinds DataGrid2. Column order matters: 0 Id, 1 nomeconto, 2 Sel, 3 Spent, 4 idconto, and
    ''' the index-based loops below depend on it.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "SELECT "
        sql &= vbCrLf & " TabellaContiSpesoSede.Id,"
        sql &= vbCrLf & " contoreport + ' ' + NomeConto as nomeconto, "
        ' Casting to Bit makes the bound column a Boolean, so the grid shows a checkbox.
        sql &= vbCrLf & " Cast (( TabellaContiSpesoSede.Sel) as Bit) As Sel ,"
        ' Spent is withdrawals minus deposits, the opposite sign of the combo's balance test.
        ' Withdrawals of 150 and deposits of 50 give Spent 100, while the combo sees -100, which
        ' is nonzero, so the office is listed. An account with no rows gets NULL.
        sql &= vbCrLf & " (SELECT Sum(EuroPrelievi-EuroDepositi) As Spent FROM Partitadoppia P"
        sql &= vbCrLf & " WHERE DataTransazione > " & StringaData(Id_DataBilancio)
        If Not (IsNothing.IsNt(C_Sede)) Then
            sql &= vbCrLf & " AND IdSedeAmm=" & C_Sede
        Else
            sql &= vbCrLf & " AND IdSedeAmm> 1"
        End If
        sql &= vbCrLf & " AND P.IdConto =TabellaContiSpesoSede.IdConto "
        sql &= vbCrLf & " AND not IdprogettoRendiconto = " & 10000001
        sql &= vbCrLf & " ) as Spent,"
        sql &= vbCrLf & " TabellaContiSpesoSede.IdConto as idconto"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " TabellaContiSpesoSede inner JOIN  "
        sql &= vbCrLf & " conti ON TabellaContiSpesoSede.IdConto = conti.IdConto"
        sql &= vbCrLf & " order by"
        sql &= vbCrLf & " contoreport + ' ' + NomeConto "


        Apri_Cs()
        Dim sqlDataAdapter2 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText
        sqlDataAdapter2.Clear()
        ' Loading into a DataTable lets the connection close right after the read.
        sqlDataAdapter2.Load(Command.ExecuteReader)
        Command.Dispose()
        Dim bSource2 As BindingSource
        DataGrid2.InitializeLifetimeService() 'to avoid problem with clear
        bSource2 = New BindingSource(sqlDataAdapter2, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bSource2


        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Wraps each existing header in an auto-filter header cell, and sets a 10.2-pixel
                ' font.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command)
        DataGrid2.ReadOnly = False
        With DataGrid2
            ' Only column 2 (Sel) is editable. Names and amounts are read-only.
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next

            For i = 2 To 2
                .Columns(i).ReadOnly = False
            Next
            For i = 3 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next

        End With


        With DataGrid2
            For i = 0 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 2 To 2
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 3 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

        End With

        DataGrid2.RowTemplate.Height = 18
        On Error Resume Next
        ' Hides the Id and idconto columns, which are still read by the click handlers.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 350
        DataGrid2.Columns(2).Width = 50
        DataGrid2.Columns(4).Visible = False
        DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        For i = 3 To 3
            ' Formats Spent with thousands separators and two decimals.
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 100
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i



    End Sub
    ''' <summary>
    ''' F12 resets every row to 18 pixels high.
    ''' </summary>
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        Select Case eventArgs.KeyCode
            Case Keys.F12

                ' Setting the template alone affects only new rows, so each existing row is set as
                ' well.
                DataGrid2.RowTemplate.Height = 18
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 18
                Next
            Case Else


        End Select
    End Sub

    ''' <summary>
    ''' Label1 reads "Field" in every language. Label21 follows the client language code, with
    ''' Italian when the code is not recognised.
    ''' </summary>
    Private Sub TraduciFormContiSpesoItalia()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Field"
            Case "ES"

                Label1.Text = "Field"
            Case "PO"
                Label1.Text = "Field"
            Case "FR"

                Label1.Text = "Field"

            Case Else

                Label1.Text = "Field"
        End Select

        Select Case Id_LinguaClient
            Case "EN"

                Label21.Text = "Move to HQ"

                Exit Sub


            Case "ES"

                Label21.Text = "Mudarse a la Sede Central"

                Exit Sub

            Case "PO"

                Label21.Text = "Deslocar-se para o QG"

                Exit Sub

            Case "FR"

                Label21.Text = "Déménagement au QG"

                Exit Sub

            Case Else

                Label21.Text = "Sposta il Field su HQ"

                Exit Sub

        End Select

    End Sub
End Class
