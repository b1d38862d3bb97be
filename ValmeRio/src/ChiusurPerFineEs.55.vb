' Shows the rows of a working table, named by NomeTabellaCPr_Cr, in a grid with one row per
' project and currency. The user can tick rows through the Sel column and can type amounts into
' SALDO and SALDOE, and each change is written straight to the table. RidimensionaCPr_Cr reloads
' and formats the grid after every change. The mouse-click handler toggles Sel and then reapplies
' the table-wide selection rules. CellBeginEdit stores the original cell value in SalvaValore, and
' CellEndEdit either saves the new amount and adjusts the credit columns or puts that stored value
' back. The handlers share sql, N_rigaCPr_Cr, the scroll and row positions, x, y and SalvaValore,
' so CellBeginEdit must run before CellEndEdit.
Imports System
Imports System.Linq
Imports ADODB
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form




    Private Sub RidimensionaCPr_Cr()

        ' Any failing step is skipped without a message, so a missing column or an empty grid can
        ' leave the formatting half applied instead of raising an error.
        On Error Resume Next

        ' Later code addresses columns by index, so this select list fixes the order: 0
        ' IDTransazione, 4 Sel, 5 to 12 the amounts, 13 to 15 the badges, 16 to 21 the ids, 22
        ' Budget and 23 Introiti. The fourth column counts the rows that share this project and
        ' currency, so a value above 1 shows a repeated pair.
        sql = "SELECT"
        sql = sql & vbCrLf & "  IDTransazione"
        sql = sql & vbCrLf & " , Pr.TitoloBreve as Project"
        sql = sql & vbCrLf & " , V.Descrizione as Curr"
        sql = sql & vbCrLf & " , (Select Count(Idvaluta) from  " & NomeTabellaCPr_Cr & "  T Where IdProgetto = Tb.IdProgetto and IdValuta = Tb.IdValuta)"
        sql = sql & vbCrLf & " , Sel "
        sql = sql & vbCrLf & " , SaldoCrItalia"
        sql = sql & vbCrLf & " , SaldoCrLoco"
        sql = sql & vbCrLf & " , SaldoProventi"
        sql = sql & vbCrLf & " , SALDO"
        sql = sql & vbCrLf & " , SaldoCrItaliaE"
        sql = sql & vbCrLf & " , SaldoCrLocoE"
        sql = sql & vbCrLf & " , SaldoProventiE"
        sql = sql & vbCrLf & " , SALDOE"
        sql = sql & vbCrLf & ",  BadgeCrI"
        sql = sql & vbCrLf & ",  BadgeCrL "
        sql = sql & vbCrLf & ",  BadgeD "
        sql = sql & vbCrLf & " , IdProgetto"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdContoCrHq"
        sql = sql & vbCrLf & " , IdContoCrLoco"
        sql = sql & vbCrLf & " , IdContoPr"
        sql = sql & vbCrLf & " , Budget"
        sql = sql & vbCrLf & " , Introiti"

        ' Both joins are inner, so a row whose project or currency is missing from Progetti or
        ' Valute is not shown.
        sql = sql & vbCrLf & " FROM    " & NomeTabellaCPr_Cr & " AS TB"
        sql = sql & vbCrLf & " INNER JOIN Progetti PR on Pr.Id = Tb.Idprogetto"
        sql = sql & vbCrLf & " INNER JOIN Valute V on V.Id = Tb.IdValuta"
        sql = sql & vbCrLf & " ORDER BY Pr.TitoloBreve"


        ' Apri_Cs supplies the connection cs, which is closed again through Cs_close once the data
        ' has been loaded.
        Call Apri_Cs()

        Dim DataSet As New DataTable()
        CommandCPr_Cr = cs.CreateCommand()
        CommandCPr_Cr.CommandText = sql
        StringaExportCPO1 = CommandCPr_Cr.CommandText

        DataSet.Clear()
        ' The whole result is copied into the DataTable, so the reader and connection can close
        ' before the grid is formatted.
        DataSet.Load(CommandCPr_Cr.ExecuteReader())

        CommandCPr_Cr.Dispose()

        DataGridCPr_Cr.InitializeLifetimeService()

        Dim source = New BindingSource(DataSet, Nothing)



        DataGridCPr_Cr.ReadOnly = False

        DataGridCPr_Cr.DataSource = source

        If Not DataGridCPr_Cr.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGridCPr_Cr.Columns
                ' Each header is wrapped in an auto-filter header cell, which gives every column a
                ' filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGridCPr_Cr.AutoResizeColumns()
        DataGridCPr_Cr.RowTemplate.Height = 18

        Call Cs_close(cs, CommandCPr_Cr)
        DataGridCPr_Cr.ReadOnly = False

        On Error Resume Next

        ' The Italian headers are set only when CheckIntroiti is ticked; otherwise the grid shows
        ' the SQL column names.
        If CheckIntroiti.CheckState = CheckState.Checked Then

            DataGridCPr_Cr.Columns(1).HeaderText = "Progetto"
            DataGridCPr_Cr.Columns(2).HeaderText = "Val"

            DataGridCPr_Cr.Columns(5).HeaderText = "Crediti Italia"
            DataGridCPr_Cr.Columns(6).HeaderText = "Crediti Loco"
            DataGridCPr_Cr.Columns(7).HeaderText = "Introiti"
            DataGridCPr_Cr.Columns(8).HeaderText = "G/Conto"

            DataGridCPr_Cr.Columns(9).HeaderText = "Crediti Italia €"
            DataGridCPr_Cr.Columns(10).HeaderText = "Crediti Loco €"
            DataGridCPr_Cr.Columns(11).HeaderText = "Introiti €"
            DataGridCPr_Cr.Columns(12).HeaderText = "G/Conto €"

        End If

        With DataGridCPr_Cr

            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow

            Next i

            ' White marks the columns the user works in: Sel (4), SALDO (8) and SALDOE (12).
            .Columns(4).DefaultCellStyle.BackColor = Color.White
            .Columns(8).DefaultCellStyle.BackColor = Color.White
            .Columns(12).DefaultCellStyle.BackColor = Color.White
            .Refresh()

        End With

        ' Only columns 4 and 8 are made editable explicitly. Column 12 is skipped by every
        ' read-only loop, so it stays editable because the grid itself is not read-only.
        For i = 0 To 3
            DataGridCPr_Cr.Columns(i).ReadOnly = True
        Next

        For i = 4 To 4
            DataGridCPr_Cr.Columns(i).ReadOnly = False
            DataGridCPr_Cr.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        For i = 5 To 7
            DataGridCPr_Cr.Columns(i).ReadOnly = True
        Next

        For i = 8 To 8
            DataGridCPr_Cr.Columns(i).ReadOnly = False

        Next

        For i = 9 To 11
            DataGridCPr_Cr.Columns(i).ReadOnly = True
        Next


        For i = 13 To DataGridCPr_Cr.Columns.Count - 1
            DataGridCPr_Cr.Columns(i).ReadOnly = True
        Next

        DataGridCPr_Cr.Columns(0).Visible = False


        ' Columns 5 to 12 are the eight amount columns, shown with two decimals and thousands
        ' separators.
        For i = 5 To 12
            DataGridCPr_Cr.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCPr_Cr.Columns(i).Width = 100
            DataGridCPr_Cr.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        DataGridCPr_Cr.Columns("Introiti").DefaultCellStyle.Format = "#,##0.00"
        DataGridCPr_Cr.Columns("Introiti").Width = 90
        DataGridCPr_Cr.Columns("Introiti").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGridCPr_Cr.Columns("Budget").DefaultCellStyle.Format = "#,##0.00"
        DataGridCPr_Cr.Columns("Budget").Width = 90
        DataGridCPr_Cr.Columns("Budget").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGridCPr_Cr.Columns("BadgeCrI").Width = 80
        DataGridCPr_Cr.Columns("BadgeCrL").Width = 80
        DataGridCPr_Cr.Columns("BadgeD").Width = 80


        ' With the 24 selected columns, Count - 3 is 21, so the ids in columns 16 to 21 are hidden
        ' while Budget and Introiti stay visible.
        For i = 16 To DataGridCPr_Cr.Columns.Count - 3
            DataGridCPr_Cr.Columns(i).Visible = False
        Next


        On Error Resume Next
        DataGridCPr_Cr.Rows(0).Selected = False

        ' The click handler copies the selected row index into x and the first visible row into y,
        ' and these are used here to restore the scroll position and selection after a reload.
        PosDgvCPr_Cr = x
        PosStartCPr_Cr = y

        If IsNt(PosDgvCPr_Cr) = False Then
            DataGridCPr_Cr.FirstDisplayedScrollingRowIndex = PosStartCPr_Cr
            DataGridCPr_Cr.Rows(DataGridCPr_Cr.FirstDisplayedScrollingRowIndex).Selected = False

            DataGridCPr_Cr.Rows(0).Selected = False
            DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Selected = True


        End If

    End Sub
    ''' <summary>
    ''' Clicks on the balance columns start editing, and clicks on Sel toggle the flag in the table
    ''' and re-run the selection rules.
    ''' </summary>
    Private Sub DataGridCPr_Cr_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridCPr_Cr.CellMouseClick


        On Error Resume Next

        If DataGridCPr_Cr Is Nothing Then Exit Sub

        If IsNt(DataGridCPr_Cr.Rows.Count) = True Then Exit Sub


        Dim campo As String
        Dim CheckVal As Integer

        campo = DataGridCPr_Cr.Columns(e.ColumnIndex).Name

        ' Clicking a balance column opens the editor straight away; CellEndEdit saves the value
        ' that is typed in.
        If campo Like "SaldoE" Then
            DataGridCPr_Cr.BeginEdit(True)
            Exit Sub
        End If


        If campo Like "SALDO" Then
            DataGridCPr_Cr.BeginEdit(True)
            Exit Sub
        End If


        ' Only the Sel column goes on from here, and a click on the header row (RowIndex -1) is
        ' ignored.
        If LCase(campo) <> "sel" Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub


        CheckVal = ControllaCheckCell(DataGridCPr_Cr, e.ColumnIndex)

        ' The positions are also copied to x and y so that RidimensionaCPr_Cr can restore them
        ' after the reload.
        PosStartCPr_Cr = DataGridCPr_Cr.FirstDisplayedScrollingRowIndex
        PosDgvCPr_Cr = DataGridCPr_Cr.CurrentRow.Index
        x = PosDgvCPr_Cr
        y = PosStartCPr_Cr
        N_rigaCPr_Cr = DataGridCPr_Cr.Rows(DataGridCPr_Cr.CurrentRow.Index).Cells("IdTransazione").Value
        ' The value from ControllaCheckCell has its sign flipped before it is written as the new
        ' Sel value for this transaction.
        CheckVal = CheckVal * -1

        sql = "update " & NomeTabellaCPr_Cr & " Set Sel = " & CheckVal
        sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCPr_Cr
        Call EseguiSqlComm(sql)


        ' When CheckIntroiti is not ticked, every row with a zero Saldo or SaldoE is forced to
        ' Sel=1, whatever was clicked.
        If CheckIntroiti.CheckState = CheckState.Checked Then
        Else


            sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=1 WHERE Saldo =0"
            Call EseguiSqlComm(sql)

            sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=1 WHERE SaldoE=0"
            Call EseguiSqlComm(sql)


        End If


        sql = sql & vbCrLf & ",  [BadgeCrI] nvarchar(20) NULL"
        sql = sql & vbCrLf & ",  [IdContoCrHq] [int] NULL "
        sql = sql & vbCrLf & ",  [IdContattoCrHq] [int] NULL "

        ' The deselect rules run after the forced selection, so they take priority. Here a row is
        ' cleared if its Italian credit account is listed in TipoAnagrafica, it has no contact
        ' (IdContattoCrHq = 0) and SaldoCrItaliaE is not zero.
        sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=0 WHERE IdContattoCrHq =0 And SaldoCrItaliaE <> 0 And EXISTS"
        sql = sql & vbCrLf & " (Select IdConto From TipoAnagrafica where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrHq)"
        Call EseguiSqlComm(sql)

        ' A row is also cleared if its Italian credit account is listed in ContiBadge, no badge is
        ' set and the euro balance is not zero.
        sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=0 WHERE BadgeCrI Is Null And SaldoCrItaliaE <> 0 And EXISTS"
        sql = sql & vbCrLf & "( Select IdConto From ContiBadge where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrHq)"
        Call EseguiSqlComm(sql)

        sql = sql & vbCrLf & ",  [BadgeCrL] nvarchar(20) NULL"
        sql = sql & vbCrLf & ",  [IdContattoCrLoco] [int] NULL "
        sql = sql & vbCrLf & ",  [IdContoCrLoco] [int] NULL "

        ' These are the same two checks for the local credit account, using IdContattoCrLoco,
        ' BadgeCrL and SaldoCrLocoE.
        sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=0 WHERE IdContattoCrLoco =0 And SaldoCrLocoE <> 0 And EXISTS"
        sql = sql & vbCrLf & " (Select IdConto From TipoAnagrafica where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrLoco)"
        Call EseguiSqlComm(sql)

        sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=0 WHERE BadgeCrL Is Null And SaldoCrLocoE <> 0  And EXISTS"
        sql = sql & vbCrLf & " (Select IdConto From ContiBadge where idConto = " & NomeTabellaCPr_Cr & ".IdContoCrLoco)"
        Call EseguiSqlComm(sql)


        sql = sql & vbCrLf & ",  [BadgeD] nvarchar(20) NULL"
        sql = sql & vbCrLf & ",  [IdContoPr] [int] NULL"
        sql = sql & vbCrLf & ",  [IdContattoPr] [int] NULL"

        ' For the IdContoPr account the contact and badge checks apply whatever the amounts are.
        sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=0 WHERE IdContattoPr =0  And EXISTS"
        sql = sql & vbCrLf & " (Select IdConto From TipoAnagrafica where idConto = " & NomeTabellaCPr_Cr & ".IdContoPr)"
        Call EseguiSqlComm(sql)


        sql = "update  " & NomeTabellaCPr_Cr & " Set Sel=0 WHERE BadgeD Is Null And EXISTS"
        sql = sql & vbCrLf & " (Select IdConto From ContiBadge where idConto = " & NomeTabellaCPr_Cr & ".IdContoPr)"
        Call EseguiSqlComm(sql)


        ' The grid is reloaded so that it shows the Sel values now stored in the table, including
        ' those changed by the rules.
        Call RidimensionaCPr_Cr()

        N_rigaCPr_Cr = 0


    End Sub

    ''' <summary>
    ''' Records which transaction and cell are being edited so that CellEndEdit can save the new
    ''' value or undo it.
    ''' </summary>
    Private Sub DataGridCPr_Cr_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridCPr_Cr.CellBeginEdit


        On Error Resume Next
        If DataGridCPr_Cr Is Nothing Then Exit Sub

        If IsNt(DataGridCPr_Cr.Rows.Count) = True Then Exit Sub

        PosStartCPr_Cr = DataGridCPr_Cr.FirstDisplayedScrollingRowIndex
        PosDgvCPr_Cr = DataGridCPr_Cr.CurrentRow.Index
        N_rigaCPr_Cr = DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("IdTransazione").Value

        Dim campo As String = DataGridCPr_Cr.Columns(e.ColumnIndex).Name
        On Error Resume Next
        ' SalvaValore keeps the value from before the edit; CellEndEdit writes it back when the
        ' edit is rejected or fails.
        SalvaValore = DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells(campo).Value

    End Sub

    ''' <summary>
    ''' Saves an edited SALDO or SALDOE value to the table, raises the matching credit balance when
    ''' needed and then reloads the grid.
    ''' </summary>
    Private Sub DataGridCPr_Cr_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridCPr_Cr.CellEndEdit

        If DataGridCPr_Cr Is Nothing Then Exit Sub

        If IsNt(DataGridCPr_Cr.Rows.Count) = True Then Exit Sub


        PosStartCPr_Cr = DataGridCPr_Cr.FirstDisplayedScrollingRowIndex
        PosDgvCPr_Cr = DataGridCPr_Cr.CurrentRow.Index
        Dim campo As String = DataGridCPr_Cr.Columns(e.ColumnIndex).Name


        ' A row with no IdTransazione, such as a new row, cannot be saved, so its old value is put
        ' back.
        If IsNt(DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("IdTransazione").Value) = True Then
            DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells(campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        N_rigaCPr_Cr = DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("IdTransazione").Value

        On Error Resume Next
        Dim ValoreToTrasfer As String = DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells(campo).Value

        ' From here on, any error jumps to ErrControllo, which shows the message and puts back the
        ' value from before the edit.
        On Error GoTo ErrControllo

        ' Only columns whose lowercase name starts with "saldo" are saved. All others are put
        ' back, and this includes Sel, whose value the click handler writes directly.
        If LCase(campo) Like "saldo*" Then

        Else
            DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells(campo).Value = SalvaValore
            SalvaValore = ""
            Exit Sub


        End If


        If IsNumeric(ValoreToTrasfer) Then
            ' Dots are turned into commas before the conversion to Double. For example, "1234.5"
            ' becomes "1234,5", which reads as 1234.5 in a culture that uses a decimal comma. Text
            ' that is not a number fails at the Double conversion below and goes to ErrControllo.
            ValoreToTrasfer = Replace(ValoreToTrasfer, ".", ",")
            Dim n As Double = ValoreToTrasfer
            ValoreToTrasfer = n

        End If


        If LCase(campo) Like "saldo*" Then
        Else

            SalvaValore = ""
            Exit Sub
        End If

        ' With no wildcards Like is an exact match, so this branch handles only the Saldo column.
        ' The value is written through a keyset recordset with pessimistic locking on cn.
        If LCase(campo) Like "saldo" Then
            Dim pa As Double = ValoreToTrasfer
            Dim k1 As Recordset = rrcd1
            sql = "Select  " & campo & " from " & NomeTabellaCPr_Cr & ""
            sql = sql & vbCrLf & " where  IdTransazione=" & N_rigaCPr_Cr & ""

            k1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            k1.Fields(0).Value = pa
            k1.Update()
            k1.Close()

            ' For rows whose IdValuta is 1001, SaldoE is set to the same amount, so both balances
            ' stay equal.
            If DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("IdValuta").Value = 1001 Then

                sql = "Select  SaldoE from " & NomeTabellaCPr_Cr & ""
                sql = sql & vbCrLf & " where  IdTransazione=" & N_rigaCPr_Cr & ""

                k1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                k1.Fields(0).Value = pa
                k1.Update()
                k1.Close()

            End If

            k1 = Nothing
        Else

            ' This mirrors the Saldo branch: when SaldoE is edited on a row with IdValuta 1001,
            ' Saldo gets the same amount.
            If LCase(campo) Like "saldoe" Then
                Dim pa As Double = ValoreToTrasfer
                Dim k1 As Recordset = rrcd1
                sql = "Select  " & campo & " from " & NomeTabellaCPr_Cr & ""
                sql = sql & vbCrLf & " where  IdTransazione=" & N_rigaCPr_Cr & ""

                k1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                k1.Fields(0).Value = pa
                k1.Update()
                k1.Close()
                k1 = Nothing


                If DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("IdValuta").Value = 1001 Then

                    Dim k2 As Recordset = rrcd1
                    sql = "Select  saldo from " & NomeTabellaCPr_Cr & ""
                    sql = sql & vbCrLf & " where  IdTransazione=" & N_rigaCPr_Cr & ""

                    k2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    k2.Fields(0).Value = pa
                    k2.Update()
                    k2.Close()
                    k2 = Nothing

                End If


            End If
        End If

        sql = sql & vbCrLf & " , SaldoCrItalia"
        sql = sql & vbCrLf & " , SaldoCrLoco"
        sql = sql & vbCrLf & " , SaldoCrItaliaE"
        sql = sql & vbCrLf & " , SaldoCrLocoE"


        ' For IdValuta 1001 the Italian credit balance is raised to the balance whenever it is
        ' lower. For example, if SaldoCrItaliaE is 500 and SaldoE is 800, both SaldoCrItalia and
        ' SaldoCrItaliaE take the Saldo and SaldoE values.
        sql = "UPDATE " & NomeTabellaCPr_Cr & " SET SaldoCrItalia = Saldo,SaldoCrItaliaE =SaldoE "
        sql = sql & vbCrLf & " where  IdTransazione=" & N_rigaCPr_Cr & ""
        sql = sql & vbCrLf & " AND IdValuta = 1001"
        sql = sql & vbCrLf & " AND SaldoCrItaliaE<SaldoE"


        cn.Execute(sql)

        ' For IdValuta above 1001 the local credit columns are raised instead, and the test
        ' compares SaldoCrLoco with Saldo rather than the euro values.
        sql = "UPDATE " & NomeTabellaCPr_Cr & " SET SaldoCrLoco = Saldo,SaldoCrLocoE= SaldoE "
        sql = sql & vbCrLf & " where  IdTransazione=" & N_rigaCPr_Cr & ""
        sql = sql & vbCrLf & " AND IdValuta > 1001"
        sql = sql & vbCrLf & " AND SaldoCrLoco<Saldo"

        cn.Execute(sql)


        N_rigaCPr_Cr = 0

        ' The reload shows the saved values. The position is then read back from the grid as it
        ' stands after the refresh.
        Call RidimensionaCPr_Cr()


        PosStartCPr_Cr = DataGridCPr_Cr.FirstDisplayedScrollingRowIndex
        PosDgvCPr_Cr = 0

        PosDgvCPr_Cr = DataGridCPr_Cr.CurrentRow.Index


        Exit Sub

' A failing step stops the save: the error is shown and the value before the edit is put back.
ErrControllo:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        ' Any pending edit on rrcd1 is cancelled and the recordset is closed, so the next save can
        ' open it again.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells(campo).Value = SalvaValore
        SalvaValore = ""
        N_rigaCPr_Cr = 0

    End Sub

    ''' <summary>
    ''' Grid conversion errors are suppressed so that a bad entry does not throw. CellEndEdit then
    ''' deals with the value itself.
    ''' </summary>
    Private Sub DataGridCPr_Cr_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridCPr_Cr.DataError


        Dim str As String
        str = e.ToString()
        e.ThrowException = False
    End Sub


End Class
