' Builds and edits per-group balance rows for one account on this form. CaricaChiusure sums the
' partitadoppia movements from the balance start date up to the date in Data, grouped by group,
' contact, badge, currency, site and project. It rewrites the working table NomeTabella with one
' row per non-zero group, splitting each signed balance into a deposit or a withdrawal column, and
' then calls CalcolaTotali to show the euro totals for project 10000001 and for the other
' projects. A click on an amount column in DataGrid1 opens TextBox1 over the cell, F9 and F10 fill
' it with a converted amount, and Enter or Tab writes the values back to the grid and to the table
' row with the same IdTransazione. ComboLingua picks the language used to translate the form.
Option Strict Off
Option Explicit On
Partial Friend Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows two euro totals for account C_Conto over the same date range that CaricaChiusure uses.
    ''' Movements with idprogettorendiconto 10000001 go to SaldoOng, and all others, limited to
    ''' C_Progetto when it is set, go to saldoProgetti. Without C_Conto nothing is changed.
    ''' </summary>
    Private Sub CalcolaTotali()

        If IsNothing.IsNt(C_Conto) Then Exit Sub
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        ' The range runs from MinoreStringaData(F_DataBilancio) to the date in Data. CDate raises
        ' an error if Data holds no valid date, and this method has no error handling of its own.
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Me.Data.Text))
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( idconto =" & C_Conto
        sql = sql & vbCrLf & " ) "
        ' An aggregate without GROUP BY returns one row even when nothing matches, with NULL sums,
        ' and the IsDBNull branch turns that into 0. With TriState.False no leading zero is shown,
        ' so 0.5 appears as ".50".
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("saldoeuro").Value) Then
                    Me.SaldoOng.Text = FormatNumber(.Fields("saldoeuro").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
                Else
                    Me.SaldoOng.Text = FormatNumber(0, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
                End If
            Else
                Me.SaldoOng.Text = FormatNumber(0, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            End If
            ' rrcd0 is shared with the second query and with CaricaChiusure, so it must be closed
            ' here before the next Open, because opening an already-open ADODB recordset raises an
            ' error.
            .Close()
        End With
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Me.Data.Text))
        ' Only this second total honours C_Progetto; the first one always covers project 10000001
        ' alone.
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        End If
        sql = sql & vbCrLf & " and not "
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( idconto =" & C_Conto
        sql = sql & vbCrLf & " ) "
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("saldoeuro").Value) Then
                    Me.saldoProgetti.Text = FormatNumber(.Fields("saldoeuro").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
                Else
                    Me.saldoProgetti.Text = FormatNumber(0, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
                End If
            Else
                Me.saldoProgetti.Text = FormatNumber(0, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
            End If
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Rebuilds NomeTabella from the grouped balances of account C_Conto, then refreshes the
    ''' totals. It needs a date in Data and a value in C_Conto, and C_Progetto, C_Sede and Check1
    ''' narrow the rows.
    ''' </summary>
    Private Sub CaricaChiusure()

        If IsNothing.IsNt(Me.Data.Text) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.Default

        If IsNothing.IsNt(C_Conto) Then Exit Sub
        If IsNothing.IsNt(Me.Data.Text) Then Exit Sub
        If IsNothing.IsNt(C_Conto) Then Exit Sub

        ' Rebuilding the date with DateSerial keeps only the year, month and day of Data and drops
        ' any time part, so the upper bound of BETWEEN is that day.
        DataComodo = DateSerial(Year(CDate(Me.Data.Text)), Month(CDate(Me.Data.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(Me.Data.Text)))
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & ", SUM(partitadoppia.DValuta - partitadoppia.AValuta)AS [DValuta]"
        ' The inner join keeps only movements whose account exists in conti.
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "
        sql = sql & vbCrLf & " where "
        Val_Data = DateSerial(Year(DataComodo), Month(DataComodo), Microsoft.VisualBasic.DateAndTime.Day(DataComodo))
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & "       and idsedecompetenza=" & C_Sede
        End If

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( conti.idconto =" & C_Conto
        sql = sql & vbCrLf & " ) "
        ' With Check1 ticked, project 10000001 movements are left out, so only the other projects
        ' produce rows.
        If Me.Check1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' HAVING keeps a group when either its currency balance or its euro balance is non-zero. A
        ' group where both net to 0, such as a +100 deposit and a -100 withdrawal, produces no
        ' row.
        sql = sql & vbCrLf & " having (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
        sql = sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0)"
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' From here on, errors are ignored and execution continues with the next statement, except
        ' that a failed open of rrcd0 or rrcd1 is shown and ends the load.
        On Error Resume Next
        ' Close_rrcd runs first so that rrcd0 and rrcd1 can be reopened even if an earlier run
        ' left them open.
        Close_rrcd()
        Err.Clear()
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Close_rrcd()
            Exit Sub
        End If
        ' The working table is emptied only after the query has opened, so a failing query leaves
        ' the previous rows in place.
        EseguiSqlComm("delete from " & NomeTabella)

        rrcd1.Open(NomeTabella, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Ridimensiona()
            Close_rrcd()
            Exit Sub
        End If

        ' With a keyset cursor, RecordCount is known after MoveLast. For example, a bar Maximum of
        ' 100 and 8 groups gives a step of 12.5. When there are no groups, the table stays empty
        ' and the method returns before CalcolaTotali, so the total boxes keep their earlier
        ' values.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Ridimensiona()
            Close_rrcd()
            Exit Sub
        End If

        With rrcd1
            Do While Not rrcd0.EOF
                ' Every field is set to 0 first, so the columns not copied below and the unused
                ' half of each deposit/withdrawal pair are stored as 0 rather than NULL.
                .AddNew()
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0

                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                ' idprogetto is set to 10000001 on each row written, whatever project the group
                ' belongs to.
                .Fields("idprogetto").Value = 10000001

                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                ' Each signed sum goes into one column as a positive number. A saldoValuta of -250
                ' stores 250 in importoprelievi and leaves importodepositi at 0, and a sum of
                ' exactly 0 lands on the withdrawal side as 0.
                If rrcd0.Fields("saldoValuta").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("saldoValuta").Value
                Else
                    .Fields("importoprelievi").Value = rrcd0.Fields("saldoValuta").Value * (-1)
                End If
                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * (-1)
                End If
                ' DValuta follows the same rule: a positive net goes into DValuta and a negative
                ' net, negated, into AValuta.
                If rrcd0.Fields("DValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                Else
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value * (-1)
                End If
                .Update()
                ' The bar restarts at 0 instead of reaching Maximum. With a step of 12.5 and a
                ' Maximum of 100, it goes to 87.5 and then back to 0.
                If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                    PosizioneBarra += PassiBarra
                Else
                    PosizioneBarra = 0
                End If
                ProgressBar1.Value = PosizioneBarra
                rrcd0.MoveNext()
            Loop
        End With
        Close_rrcd()
        ProgressBar1.Visible = False
        ' Rows copied from groups whose IDContatto is NULL get 0 here.
        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' Every row of the working table is marked as ticked.
        sql = "update  " & NomeTabella & " set spunta = 1"
        EseguiSqlComm(sql)

        ' Rows whose four amounts are all zero are removed; DValuta and AValuta are not looked at.
        sql = "delete from " & NomeTabella & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        Ridimensiona()
        ' CalcolaTotali runs after the table is rebuilt, so the total boxes match the date in
        ' Data.
        CalcolaTotali()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Choosing a non-empty language hides the combo and retranslates the form.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If Not Me.ComboLingua.Text = "" Then
            Me.ComboLingua.Visible = False
            TraduciFormChiusuraPatrimoniali()
        End If
    End Sub
    ''' <summary>
    ''' Each time the combo gets focus, its list is rebuilt with the three codes, and the current
    ''' language from F_Lingua is shown and selected so that typing replaces it.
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
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) and Tab (9) confirm the language just as a list selection does.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not Me.ComboLingua.Text = "" Then
                Me.ComboLingua.Visible = False
                TraduciFormChiusuraPatrimoniali()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If

        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
    End Sub
    Private Sub DataGrid1_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellClick
        ' The row and column of the current cell are saved in the form fields y and x before any
        ' check, and TextBox1_KeyPress later writes the edited value into that cell.
        y = DataGrid1.CurrentCellAddress.Y
        x = DataGrid1.CurrentCellAddress.X

        On Error Resume Next
        ' A click on a row header has column index -1 and returns without changing the editor.
        If e.ColumnIndex = -1 Then Exit Sub
        Dim colonna As String = DataGrid1.Columns(e.ColumnIndex).Name
        ' Only the four amount columns open the TextBox1 editor; any other column hides it and
        ' resets it to "0".
        If LCase(colonna) <> "eurodepositi" And
            LCase(colonna) <> "europrelievi" And
             LCase(colonna) <> "importodepositi" And
              LCase(colonna) <> "importoprelievi" Then
            With TextBox1
                .Text = "0"
                .Visible = False
            End With
            Label12.Visible = False
        Else
            With TextBox1
                ' The cell's value is shown and fully selected so that typing replaces it.
                .Text = DataGrid1.CurrentCell.Value
                .Visible = True
                Label12.Visible = True
                .Focus()
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab commits the editor.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim ValuaComodo As String

        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' A numeric entry is passed through ControllaVirgola, shown with two decimals in
            ' TextBox1 and stored in the cell saved by DataGrid1_CellClick. A non-numeric entry
            ' leaves the cell as it was, but the row is still written below.
            If IsNumeric(TextBox1.Text) Then
                ValuaComodo = TextBox1.Text
                ControllaVirgola(ValuaComodo)
                TextBox1.Text = FormatNumber(ValuaComodo, 2)
                DataGrid1.Rows(y).Cells(x).Value = ValuaComodo
            End If

            ' From here on errors are skipped, so a failed open or update leaves the table
            ' unchanged without any message while the grid keeps the new value.
            On Error Resume Next

            ' The table row is found by the IdTransazione of grid row y, and its four amounts are
            ' then taken from the grid's current row, so both have to be the same row, as they are
            ' after a click.
            TblInput = "SELECT * from " & NomeTabella & " where idtransazione  = " & DataGrid1.Rows(y).Cells("IdTransazione").Value

            With rrcd1
                .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If Not rrcd1.EOF Then
                    .Fields("importodepositi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
                    .Fields("importoprelievi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value
                    .Fields("eurodepositi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
                    .Fields("europrelievi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value

                    Cn_rrcd1Update(rrcd1)

                End If
                .Close()
            End With
            ' The editor is hidden and reset whether or not the write succeeded.
            With TextBox1
                .Text = "0"
                .Visible = False
            End With
            Label12.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' F9 and F10 fill the editor with a euro amount converted from the matching currency column of
    ''' the current row.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        Dim colonna As String
        Dim Importo As Double
        Dim nota As String
        ' This local x hides the form field x set by DataGrid1_CellClick, so that field is left
        ' untouched here.
        Dim x As Integer

        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' The first visible row and the current row index are kept in the form fields PosStart1
        ' and PosDgv1.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        x = DataGrid1.CurrentCell.ColumnIndex

        Dim KeyCode As Short = e.KeyCode
        ' Integer division by &H10000 keeps only the modifier bits of KeyData, so Shift is 0 only
        ' when no Shift, Ctrl or Alt key is held. Shift+F9, for instance, gives &H10078 \ &H10000
        ' = 1 and is ignored.
        Dim Shift As Short = e.KeyData \ &H10000
        ' F9 (120) with no modifier takes the amount from Importodepositi for eurodepositi or from
        ' importoprelievi for europrelievi. CambioUIC then converts it using the row's descrizione
        ' and the date in Data, and the result reaches the grid and the table only when Enter or
        ' Tab is pressed.
        If KeyCode = 120 And Shift = 0 Then


            colonna = DataGrid1.Columns(x).Name
            If LCase(colonna) = "eurodepositi" Then
                Importo = DataGrid1.Rows(PosDgv1).Cells("Importodepositi").Value
                nota = DataGrid1.Rows(PosDgv1).Cells("descrizione").Value
                If Not IsNothing.IsNt(Importo) And
                    Not Importo Like "euro" Then
                    Me.TextBox1.Text = CambioUIC(nota, Importo, Me.Data.Text)
                End If
            ElseIf LCase(colonna) = "europrelievi" Then
                Importo = DataGrid1.Rows(PosDgv1).Cells("importoprelievi").Value
                nota = DataGrid1.Rows(PosDgv1).Cells("descrizione").Value
                If Not IsNothing.IsNt(Importo) And
                    Not Importo Like "euro" Then
                    Me.TextBox1.Text = CambioUIC(nota, Importo, Me.Data.Text)
                End If
            End If
        End If
        ' F10 (121) does the same through Cambio instead of CambioUIC.
        If KeyCode = 121 And Shift = 0 Then
            colonna = DataGrid1.Columns(x).Name
            If LCase(colonna) = "eurodepositi" Then
                Importo = DataGrid1.Rows(PosDgv1).Cells("Importodepositi").Value
                nota = DataGrid1.Rows(PosDgv1).Cells("descrizione").Value
                If Not IsNothing.IsNt(Importo) And
                    Not Importo Like "euro" Then
                    Me.TextBox1.Text = Cambio(nota, Importo, Me.Data.Text)
                End If
            ElseIf LCase(colonna) = "europrelievi" Then
                Importo = DataGrid1.Rows(PosDgv1).Cells("importoprelievi").Value
                nota = DataGrid1.Rows(PosDgv1).Cells("descrizione").Value
                If Not IsNothing.IsNt(Importo) And
                    Not Importo Like "euro" Then
                    Me.TextBox1.Text = Cambio(nota, Importo, Me.Data.Text)
                End If
            End If
        End If

    End Sub
End Class
