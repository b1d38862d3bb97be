' Builds a work table of per-account balances from double-entry postings and shows its totals, and
' adds keyboard shortcuts for the grid editor and the description box. CaricaChiusureCPONEW
' empties the table named by NomeTabellaCPO and fills it with grouped net sums up to the end date.
' It then splits each signed net into positive deposit or withdrawal columns, and finally sums
' them into the total boxes. The F9/F10 handler reads the currency amount and description of the
' grid row at PosDgvCPO1 and writes a converted value into the editor box, using the same end
' date. Shared state includes the connection cn, the sql string and the recordset rrcd1.
Imports ADODB
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form


        ''' <summary>
        ''' Runs on every key release in the editor box; On Error Resume Next ignores every failure,
        ''' so a missing current cell or a value that cannot convert just leaves the text unchanged.
        ''' </summary>
        Private Sub TextBox1CPO_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1CPO.KeyUp
        On Error Resume Next
        Dim ColIndex As Integer
        ColIndex = Me.DataGridCPO.CurrentCell.ColumnIndex
        Dim keycode As Short = CShort(e.KeyCode)
        ' KeyData keeps the modifier flags (Shift, Control, Alt) above the low 16 bits, so
        ' dividing by &H10000 gives zero only when no modifier is held; Shift+F9 gives 1 and is
        ' ignored.
        Dim shiftkey As Short = CShort(e.KeyData \ &H10000)

        If keycode = 120 And shiftkey = 0 Then  'f9
            ' The column comes from the grid's current cell, but the row comes from PosDgvCPO1, so
            ' the amount and description are read from that row.
            Select Case LCase(Me.DataGridCPO.Columns(ColIndex).Name)
                Case "eurodepositi"
                    Dim d_Euro As Double = CDbl(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("Importodepositi").Value)
                    Dim Prima As String = CStr(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value)
                    ' Like "euro" has no wildcards, so it matches only the exact text; a row whose
                    ' description is exactly euro, in any case, is skipped.
                    If Not IsNt(d_Euro) And Not LCase(Prima) Like "euro" Then
                        Me.TextBox1CPO.Text = CambioUIC(Prima, d_Euro, Me.DataFine.Text)
                    End If
                Case "europrelievi"
                    Dim d_Euro As Double = CDbl(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("importoprelievi").Value)
                    Dim Prima As String = CStr(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value)
                    If Not IsNt(d_Euro) And Not LCase(Prima) Like "euro" Then
                        Me.TextBox1CPO.Text = CambioUIC(Prima, d_Euro, Me.DataFine.Text)
                    End If
            End Select
        End If
        ' Same checks as F9, but the conversion uses Cambio instead of CambioUIC.
        If keycode = 121 And shiftkey = 0 Then  'f10
            Select Case LCase(Me.DataGridCPO.Columns(ColIndex).Name)
                Case "eurodepositi"
                    Dim d_Euro As Double = CDbl(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("Importodepositi").Value)
                    Dim Prima As String = CStr(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value)
                    If Not IsNt(d_Euro) And Not LCase(Prima) Like "euro" Then
                        Me.TextBox1CPO.Text = Cambio(Prima, d_Euro, Me.DataFine.Text)
                    End If
                Case "europrelievi"
                    Dim d_Euro As Double = CDbl(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("importoprelievi").Value)
                    Dim Prima As String = CStr(Me.DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value)
                    If Not IsNt(d_Euro) And Not LCase(Prima) Like "euro" Then
                        Me.TextBox1CPO.Text = Cambio(Prima, d_Euro, Me.DataFine.Text)
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets typing replace the whole description.
    ''' </summary>
    Private Sub DescrizioneCPO_Enter(eventSender As Object, eventArgs As EventArgs) Handles DescrizioneCPO.Enter
        With Me.DescrizioneCPO
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub DescrizioneCPO_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DescrizioneCPO.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' Enter and Tab are marked handled so their default behaviour is suppressed, and focus
        ' moves to ButCPO10 instead; a failure to focus is ignored.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            Me.ButCPO10.Focus()
        End If

    End Sub
    Private Sub CaricaChiusureCPONEW()
        ' The load is skipped only when all three filters are unset, so any one filter being set
        ' is enough to go on.
        If IsNt(Me.C_Progetto) And IsNt(Me.C_Sede) And IsNt(Me.C_ContoF) Then
            Exit Sub
        End If
        If IsNt(Me.DataFine.Text) Then
            Exit Sub
        End If

        ' From here on, a failing statement stops the load and reports the error.
        On Error GoTo ErrCaricaCPO
        Me.Cursor = Cursors.WaitCursor

        Dim e As Date
        ' Rebuilding the date from its year, month and day drops any time part, so the upper bound
        ' is the end date at midnight.
        e = DateSerial(Year(CDate(Me.DataFine.Text)), Month(CDate(Me.DataFine.Text)), Day(CDate(Me.DataFine.Text)))
        Me.Cursor = Cursors.AppStarting
        ' The work table is emptied first, so each load replaces the previous results instead of
        ' adding to them.
        sql = "Delete from " & NomeTabellaCPO
        cn.Execute(sql)

        sql = "INSERT INTO " & NomeTabellaCPO & " ("
        sql = sql & vbCrLf & "   idgruppo"
        sql = sql & vbCrLf & "  , IDConto"
        sql = sql & vbCrLf & "  , IDContatto"
        sql = sql & vbCrLf & "  , IdValuta"
        sql = sql & vbCrLf & "  , ImportoDepositi"
        sql = sql & vbCrLf & "  , ImportoPrelievi"
        sql = sql & vbCrLf & "  , EuroDepositi"
        sql = sql & vbCrLf & "  , EuroPrelievi"
        sql = sql & vbCrLf & "  , DValuta"
        sql = sql & vbCrLf & "  , AValuta"
        sql = sql & vbCrLf & "  , SaldoOngValuta"
        sql = sql & vbCrLf & "  , SaldoOng"
        sql = sql & vbCrLf & "  , IdProgetto"
        sql = sql & vbCrLf & "  , Spunta"
        sql = sql & vbCrLf & "  , idprogettorendiconto"
        sql = sql & vbCrLf & "  , IdSedeAmm"
        sql = sql & vbCrLf & "  , IdSedeCompetenza"
        sql = sql & vbCrLf & "  , Badge"
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        ' Each group's signed net goes into the deposit-side columns only; the withdrawal-side
        ' columns get 0 and are filled later by the sign-splitting updates.
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " SUM(partitadoppia.DValuta - partitadoppia.AValuta) AS [SaldoReport],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.badge "
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "
        sql = sql & vbCrLf & " where "
        ' Val_Data is set to the end date here but is not read again in this method.
        Val_Data = DateSerial(Year(e), Month(e), Day(e))
        ' The date range is inclusive at both ends, from Id_DataEsercizio to the end date.
        sql = sql & vbCrLf & " datatransazione between " & (StringaData(Id_DataEsercizio))
        sql = sql & vbCrLf & " and " & StringaData(e)
        ' Each optional filter is appended as a raw value, and only when it is set.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto
        End If
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "       and idsedecompetenza=" & C_Sede
        End If
        If Not IsNt(C_ContoF) Then
            sql = sql & vbCrLf & "       and partitadoppia.IdConto=" & C_ContoF
        End If
        sql = sql & vbCrLf & " and "
        ' Only accounts whose idmastro is 2, 3 or above 4 are included.
        sql = sql & vbCrLf & " ( conti.idmastro between 2 and 3 "
        sql = sql & vbCrLf & " or conti.idmastro > 4"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' Groups whose euro net is zero are dropped when the rows are inserted.
        sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"
        cn.Execute(sql)
        ProgressBar1.Visible = False
        'ora cancello eliminare le righe con saldo = a zero
        sql = "update  " & NomeTabellaCPO & " set idcontatto = 0 where"
        ' Null contacts become 0, so later queries on the table see a number.
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        sql = "delete from " & NomeTabellaCPO & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)
        ' Negative nets move to the withdrawal column as positive values. The copy must run before
        ' the zeroing update, because both updates select rows by the same negative deposit value.
        ' For example, a net of -150 becomes ImportoPrelievi 150 and ImportoDepositi 0, while +150
        ' stays in ImportoDepositi.
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " ImportoPrelievi =importodepositi *-1 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " importodepositi =0 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        ' Same split for the euro columns, in the same copy-then-zero order.
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " Europrelievi =eurodepositi *-1 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " eurodepositi =0 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)
        'imposto l'Avere come positivo e predispongo la inversione
        'se sono in avere sarà negativo
        'per cui io scelgo di rendro positivo e lo vedo in alto
        'Dare D_ValutaOrig
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        ' Same split for DValuta into AValuta, so credit balances show as positive.
        sql = sql & vbCrLf & " AValuta =DValuta *-1 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " DValuta =0 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        ' The boxes start at 0.00, so a null sum leaves a zero instead of stale text.
        Me.TDareCPO.Text = FormatNumber(0, 2)
        Me.TAvereCPO.Text = FormatNumber(0, 2)
        Me.SaldoCPO.Text = FormatNumber(0, 2)
        Me.BalanceCPO.Text = FormatNumber(0, 2)
        With rrcd1
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("dare").Value) Then
                    Me.TDareCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                    Me.BalanceCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                End If
                If Not IsNt(.Fields("avere").Value) Then
                    Me.TAvereCPO.Text = FormatNumber(.Fields("avere").Value, 2)
                    ' The balance is dare minus avere; adding 0 to the text forces numeric
                    ' arithmetic. For example, dare 1000 and avere 250 give 750.00.
                    Me.BalanceCPO.Text = FormatNumber(Me.BalanceCPO.Text + 0 - .Fields("avere").Value, 2)
                End If
            End If
            .Close()
        End With
        Me.Cursor = Cursors.Default
        ' Runs only after a successful load; the error path skips it.
        RidimensionaCPO()
        Exit Sub
ErrCaricaCPO:
        ' The recordset is closed only if it is still open, so the next load can reopen it.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub


End Class
