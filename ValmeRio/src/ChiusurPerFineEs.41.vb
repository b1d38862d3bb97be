' Rebuilds a work table, named by NomeTabellaCPO, with the grouped net balances of the transit
' account over the chosen date range, and lets the user work with those rows.
' CaricaChiusureCTransito empties the table, fills it from partitadoppia, moves negative amounts
' into their opposite columns, shows euro totals and calls RidimensionaCTC. A double click on
' DataGridCApp copies the row's keys into shared Id_* variables and opens MovimentiFiltri_Pd. A
' click in the spunta column writes a new tick value for that row. The buttons open other forms by
' name and hide or close this one.
Option Strict Off
Option Explicit On

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Without a transit account the form cannot work, so it warns and closes itself. An empty end
    ''' date ends the load silently and leaves the work table as it was.
    ''' </summary>
    Private Sub CaricaChiusureCTransito()

        If IsNothing.IsNt(F_IdContoTransitorio()) Then
            MsgBox(S_WarnTransitorioPatr(), vbOKOnly)
            Me.Close()
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Then Exit Sub
        ' From here on a failing statement does not stop the routine by itself, except that a
        ' failed delete or insert on the work table ends the load with a message.
        On Error Resume Next
        Dim DataOk As Date
        Me.Cursor = Cursors.WaitCursor
        DataOk = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.Day(DataFine.Text))
        Me.Cursor = Cursors.AppStarting

        ' Every load starts from an empty work table, so rows from an earlier range or filter
        ' never mix with the new ones.
        sql = "Delete from " & NomeTabellaCPO

        cn.Execute(sql)
        If Err.Number <> 0 Then
            Me.Cursor = Cursors.Default
            MsgBox(Err.Description, vbOKOnly)
            Exit Sub
        End If

        ' The SELECT fills the 18 INSERT columns by position, not by name. Currency net goes to
        ' ImportoDepositi, euro net to EuroDepositi and report net to DValuta. Their opposite
        ' columns, the two SaldoOng columns and Spunta all start at 0.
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

        ' The net can be negative, for example deposits 100 and withdrawals 250 give -150. That
        ' value is split into the right column by the updates further down.
        sql = sql & vbCrLf & " SUM(partitadoppia." & "ImportoDepositi" & " - " & "partitadoppia.ImportoPrelievi" & ") AS [SaldoValuta], "

        sql = sql & vbCrLf & " 0, "

        sql = sql & vbCrLf & " SUM(partitadoppia." & "EuroDepositi" & " - " & "partitadoppia.EuroPrelievi" & ") AS [SaldoEuro],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " SUM(partitadoppia." & "DareRendiconto" & " - " & "partitadoppia.Avererendiconto" & ") AS [SaldoReport],"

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

        ' BETWEEN includes both the start and the end date. StringaData turns the text boxes into
        ' the date literals used in the query.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)

        ' The project and site filters are added only when C_Progetto or C_Sede hold a value.
        ' Otherwise every project or site is included.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and   idprogettorendiconto = " & C_Progetto
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "   and idsedecompetenza=" & C_Sede
        End If

        sql = sql & vbCrLf & " and "

        ' Only movements on the transit account are read. The inner join also drops any movement
        ' whose account has no row in conti.
        sql = sql & vbCrLf & " ( partitadoppia.idconto=" & F_IdContoTransitorio() & " ) "

        ' One row comes out for each distinct mix of group, badge, account, contact, currency,
        ' sites and projects.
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

        ' Groups whose euro net is zero are left out, even when the currency or report net is not
        ' zero.
        sql = sql & vbCrLf & " having not SUM(partitadoppia." & "EuroDepositi" & " - " & "partitadoppia.EuroPrelievi" & ") =0"

        cn.Execute(sql)
        ProgressBar1.Visible = False
        If Err.Number <> 0 Then
            Me.Cursor = Cursors.Default
            MsgBox(Err.Description, vbOKOnly)
            Exit Sub
        End If

        ' Rows with no contact get 0 instead of null.
        sql = "update  " & NomeTabellaCPO & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' Rows where all four amount columns are zero are removed.
        sql = "delete from " & NomeTabellaCPO & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        ' The copy must run before the zeroing below, because the zeroing would erase the value.
        ' Example: importodepositi -150 becomes ImportoPrelievi 150 and importodepositi 0.
        ' Overwriting ImportoPrelievi loses nothing, since the insert set it to 0.
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " ImportoPrelievi =importodepositi *-1 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " importodepositi =0 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        ' Same two-step split for the euro columns. Deposits first get their value copied as a
        ' positive withdrawal, then are set to zero.
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " Europrelievi =eurodepositi *-1 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " eurodepositi =0 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)

        ' Same split for the report amount, from DValuta into AValuta.
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " AValuta =DValuta *-1 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " DValuta =0 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        ' Reset first, so the boxes show 0.00 when the table is empty and both sums come back
        ' null.
        TDareCtc.Text = FormatNumber(0, 2)
        TAvereCtc.Text = FormatNumber(0, 2)
        BalanceCtc.Text = FormatNumber(0, 2)

        With rrcd1
            ' The balance is dare minus avere. Example: dare 1200 and avere 450 give 750.00.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("dare").Value) = False Then
                    TDareCtc.Text = FormatNumber(.Fields("dare").Value, 2)
                    BalanceCtc.Text = FormatNumber(.Fields("dare").Value, 2)
                End If
                If IsNothing.IsNt(.Fields("avere").Value) = False Then
                    TAvereCtc.Text = FormatNumber(.Fields("avere").Value, 2)
                    ' The running balance is read back from the formatted text with CDbl. If dare
                    ' was null the box still holds 0.00, so the balance becomes minus avere.
                    BalanceCtc.Text = FormatNumber(CDbl(BalanceCtc.Text) + 0 - .Fields("avere").Value, 2)
                End If
            End If
            .Close()
        End With

        ' This delete runs after the totals are computed. Rows matching this fixed mix of project,
        ' currency and sites still count in the three totals, even though they leave the table.
        sql = "Delete FROM  " & NomeTabellaCPO & " where"

        sql = sql & vbCrLf & "idprogettorendiconto = 10000001 "
        sql = sql & vbCrLf & "and idValuta=1001 "
        sql = sql & vbCrLf & "and idsedecompetenza=1 "
        sql = sql & vbCrLf & "and idSedeAmm=1 "

        cn.Execute(sql)

        Me.Cursor = Cursors.Default

        RidimensionaCTC()

    End Sub

    ''' <summary>
    ''' Passes the chosen row to the movements filter form through shared variables.
    ''' </summary>
    Private Sub DataGridCApp_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridCApp.DoubleClick
        If DataGridCApp Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridCApp.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        ' The scroll position and row index are kept in PosStartCtc and PosDgvCtc, which outlive
        ' this handler.
        PosStartCtc = DataGridCApp.FirstDisplayedScrollingRowIndex
        PosDgvCtc = DataGridCApp.CurrentRow.Index

        ' Everything is cleared first, so a null cell in this row never keeps a value from the
        ' previous double click.
        Id_conto = 0

        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0

        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("IdSedeAmm").Value) = False Then
            Id_SedeAmm = DataGridCApp.Rows(PosDgvCtc).Cells("IdSedeAmm").Value
        End If
        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("IdSedeCompetenza").Value) = False Then
            Id_SedeCompetenza = DataGridCApp.Rows(PosDgvCtc).Cells("IdSedeCompetenza").Value
        End If

        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("IdValuta").Value) = False Then
            Id_Valuta = DataGridCApp.Rows(PosDgvCtc).Cells("IdValuta").Value
        End If
        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("IDgruppo").Value) = False Then
            ' The test uses "IDgruppo" and the read uses "idgruppo". DataGridView column lookup by
            ' name ignores case, so both refer to the same column.
            Id_gruppoMastro = DataGridCApp.Rows(PosDgvCtc).Cells("idgruppo").Value
        End If
        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("IDContatto").Value) = False Then
            Id_Fornitore = DataGridCApp.Rows(PosDgvCtc).Cells("IDContatto").Value
        End If

        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("Badge").Value) = False Then
            N_Badge = DataGridCApp.Rows(PosDgvCtc).Cells("Badge").Value
        End If

        If IsNothing.IsNt(DataGridCApp.Rows(PosDgvCtc).Cells("idprogettorendiconto").Value) = False Then
            ' Id_Progetto is taken from the idprogettorendiconto column, not from IdProgetto.
            Id_Progetto = DataGridCApp.Rows(PosDgvCtc).Cells("idprogettorendiconto").Value
        End If

        Me.Cursor = Cursors.AppStarting

        ' The target form's dates and check boxes are set before LoadForm, so the form opens with
        ' this range and these options.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Unchecked
        MovimentiFiltri_Pd.Check15.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = CheckState.Unchecked
        LoadForm("MovimentiFiltri_Pd", True)

        Me.Hide()

        ' Once LoadForm returns, the shared keys are cleared again. Any code that needs them must
        ' read them before that point.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only clicks in the spunta column do anything. All other columns fall through the Select.
    ''' </summary>
    Private Sub DataGridCApp_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCApp.CellMouseClick
        On Error Resume Next

        If DataGridCApp Is Nothing Then Exit Sub
        If IsNothing.IsNt(DataGridCApp.Rows.Count) = True Then Exit Sub
        ' Header clicks have RowIndex -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub

        Select Case LCase(DataGridCApp.Columns(e.ColumnIndex).Name)

            Case "spunta"
                Dim sp As Integer
                ' ControllaCheckCell's result is negated before it is stored. For example, 0 stays
                ' 0 and -1 is written as 1.
                sp = ControllaCheckCell(DataGridCApp, e.ColumnIndex)

                ' The scroll position and row index are also copied to x and y. N_rigaCPO holds
                ' the row's IdTransazione, so the update changes that row only.
                PosStartCPO1 = DataGridCApp.FirstDisplayedScrollingRowIndex
                PosDgvCPO1 = DataGridCApp.CurrentRow.Index
                x = PosDgvCPO1
                y = PosStartCPO1
                N_rigaCPO = DataGridCApp.Rows.Item(DataGridCApp.CurrentRow.Index).Cells("IdTransazione").Value

                sp = sp * -1

                sql = "update " & NomeTabellaCPO & " set spunta = " & sp
                sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCPO

                EseguiSqlComm(sql)

                RidimensionaCTC()

        End Select

    End Sub

    ''' <summary>
    ''' The close date is written into ChiusuraProgettiiBilancio after LoadForm, so it overwrites
    ''' whatever that form set while loading.
    ''' </summary>
    Private Sub Command14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.AppStarting
        LoadForm("ChiusuraProgettiiBilancio", True)
        ChiusuraProgettiiBilancio.DataChiusura.Text = DataFine.Text

        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Button27_Click(sender As Object, e As EventArgs) Handles Button27.Click
        ' Any error raised while closing is ignored.
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub Button29_Click(sender As Object, e As EventArgs) Handles Button29.Click
        ' Opens the form by name and hides this one, so this form's state stays available.
        LoadForm("cambiUicInterroga", True)
        Me.Hide()
    End Sub

    Private Sub Button28_Click(sender As Object, e As EventArgs) Handles Button28.Click
        LoadForm("cambInfoEuroInterroga", True)
        Me.Hide()
    End Sub
End Class
