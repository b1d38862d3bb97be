' Builds and posts a closing of balance accounts from the partitadoppia ledger through a work
' table whose name is held in NomeTabellaCPO. CaricaChiusureCPONEW empties that table and refills
' it with one net row per group, badge, account, contact, currency, site and project up to
' DataFine, then splits each signed balance into its deposit or withdrawal column. The user can
' correct amounts through the floating TextBox1CPO, where F9 or F10 fills in a euro value and
' Enter or Tab writes the grid row back to the table. ButCPO12 then walks the ticked rows, passes
' qualifying ones to ChiudiAEuro, calls P_AggiornaLocoSerie with the accumulated Inizio and Fine,
' and reloads the table. Recordsets rrcd0, rrcd1 and rrcd4, the connection cn, the sql string and
' the selection values C_Progetto, C_Sede, x, y and PosDgvCPO1 are shared through wider scope
' rather than passed between the methods.
Imports System.Windows.Forms.DataGridView
Imports System.Data
Imports ADODB
Imports System.Math


Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the closing only after confirmation and validation, so nothing is written to the ledger
    ''' while project, description or dates are missing.
    ''' </summary>
    Private Sub ButCPO12_Click(eventSender As Object, eventArgs As EventArgs) Handles ButCPO12.Click

        ' Answering No leaves before any validation, so Errore is not touched.
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub

        End If

        ' An empty description only moves the focus: no message is shown and Errore is not set.
        If IsNt(DescrizioneCPO.text) Then
            DescrizioneCPO.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj)

            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj)

            Exit Sub
        End If
        ' DataFine must be a real date because it is passed to every ChiudiAEuro call and later
        ' parsed by CaricaChiusureCPONEW.
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text)  Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()

            Exit Sub
        End If
        If Not ControllaDate(DataReg.Text, DataReg.Text, C_Progetto, 0) Then
            errore=true
            DataFine.focus
            exit sub
        End if
        ' A site is required only when the project is 10000001; for any other project an empty
        ' C_Sede passes.
        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ' The test not spunta = 0 selects every row whose tick holds any non-zero value, so a
        ' checkbox stored as -1 or as 1 both count.
        sql = "select * from " & NomeTabellaCPO & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True
            PassiBarra = 0
            PosizioneBarra = 0
            ' MoveLast lets the keyset cursor report its full RecordCount. PassiBarra is then the
            ' bar share per row, for example Maximum 100 and 8 rows gives 12.5, and MoveFirst
            ' rewinds before the loop.
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        Inizio = 0
        Fine = 0

        Do While Not rrcd0.EOF

            ' From here on any failing field read or call inside the loop is skipped and execution
            ' continues with the next statement.
            On Error Resume Next

            ' The sign is withdrawals minus deposits, the reverse of the table's
            ' deposit-minus-withdrawal balance: a row with EuroDepositi 250 and EuroPrelievi 0
            ' gives Euro = -250. DValuta is likewise AValuta minus DValuta.
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
            ' Reset for each row so Nr_RecordTCPO shows the count left by this row's ChiudiAEuro
            ' call rather than a previous one.
            nr_recordCPO = 0
            ' Only rows with a non-zero euro balance whose competence site differs from the
            ' administrative site reach ChiudiAEuro; all other ticked rows only advance the
            ' progress bar.
            If Euro <> 0 And Not (rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value) Then

                If Not (rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value) Then
                    Dim SedeCompetenza As Double = rrcd0.Fields("IdSedeCompetenza").Value
                    Dim ValutaRiga As Double = rrcd0.Fields("IdValuta").Value
                    ' rrcd4 is opened on partitadoppia filtered to idtransazione 0 just before the
                    ' call, and the row's competence site is passed as both site arguments.
                    Tbloutput1 = "select * from partitadoppia where idtransazione =0"

                    rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' The parentheses around Check2CPO.CheckState pass it by value, so the call
                    ' cannot change the checkbox state.
                    ChiudiAEuro(SedeCompetenza, SedeCompetenza, ValutaRiga, importo, Euro, DValuta, DataFine.Text, DataReg.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, (Check2CPO.CheckState), Inizio, Fine)
                    Nr_RecordTCPO.Text = nr_recordCPO

                End If


            End If

            ' The bar wraps to zero instead of overflowing: with a step of 12.5 and Maximum 100,
            ' after 7 rows the position is 87.5, and since 87.5 + 12.5 is not below 100 it resets.
            If  CDbl( PosizioneBarra)+ PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = CInt(PosizioneBarra)

            rrcd0.MoveNext()
        Loop
        ' After the loop the recordsets are closed and the range gathered in Inizio and Fine is
        ' handed to P_AggiornaLocoSerie with the global site. The work table is then rebuilt, so
        ' balances already closed reload at their new values.
        Close_rrcd()
        CreaViewes_14.P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        ProgressBar1.Visible = False
        CaricaChiusureCPONEW()
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) commits the floating editor: the typed number goes into the grid cell
    ''' at row y and column x. The table row matching that grid row's IdTransazione then receives
    ''' all four amount cells of the current grid row.
    ''' </summary>
    Private Sub TextBox1CPO_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1CPO.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            Dim ValoreStringa As String
            ' Non-numeric text skips the grid write, but the table update below still runs with
            ' the values already in the grid.
            If IsNumeric(TextBox1CPO.Text) Then
                ValoreStringa = TextBox1CPO.Text
                ControllaVirgola(ValoreStringa)
                ' The grid receives ValoreStringa as ControllaVirgola leaves it, while the editor
                ' shows it formatted to two decimals.
                TextBox1CPO.Text = FormatNumber(ValoreStringa, 2)
                DataGridCPO.Rows(y).Cells(x).Value = ValoreStringa
            End If
            ' Errors in the lookup and update below, such as a missing IdTransazione cell, are
            ' skipped so the editor is still reset and hidden.
            On Error Resume Next
            TblInput = "SELECT * from " & NomeTabellaCPO & " where idtransazione  = " & DataGridCPO.Rows(y).Cells("IdTransazione").Value

            With rrcd1
                .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd1.EOF Then
                    .Fields("importodepositi").value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("importodepositi").Value
                    .Fields("importoprelievi").value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("importoprelievi").Value
                    .Fields("eurodepositi").value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("eurodepositi").Value
                    .Fields("europrelievi").value = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("europrelievi").Value
                    Cn_rrcd1Update(rrcd1)
                End If
                .Close()
            End With
            ' After each commit the editor and its label are hidden and the editor holds "0" for
            ' the next use.
            With TextBox1CPO
                .Text = "0"
                .Visible = False
            End With
            Label12.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' F9 or F10 with no modifier fills the editor with a euro value for the amount in row
    ''' PosDgvCPO1 at the DataFine date. F9 uses CambioUIC and F10 uses Cambio. The integer division
    ''' of KeyData by &amp;H10000 keeps only the Shift, Ctrl and Alt bits, so Shift = 0 means none
    ''' is held.
    ''' </summary>
    Private Sub TextBox1CPO_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1CPO.KeyUp
        On Error Resume Next
        Dim IndiceColonna As Integer = DataGridCPO.CurrentCell.ColumnIndex
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        If KeyCode = Keys.F9 And Shift = 0 Then
            Dim Colonna As String
            Colonna = DataGridCPO.Columns(IndiceColonna).Name
            ' The euro deposit column converts Importodepositi and the euro withdrawal column
            ' converts importoprelievi; any other column leaves the editor text unchanged.
            Select Case  lCase(Colonna)
                Case "eurodepositi"
                    Dim Valore As Double
                    Valore = DataGridCPO.Rows(PosDgvCPO1).Cells("Importodepositi").Value
                    Dim Descrizione As String
                    Descrizione = DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value
                    ' Like with no wildcard matches only the exact lower-cased text "euro", and
                    ' such a description skips the conversion.
                    If Not IsNt(Valore) And Not LCase(Descrizione) Like "euro" Then
                        TextBox1CPO.Text = CambioUIC(Descrizione, Valore, DataFine.Text)
                    End If
                Case "europrelievi"
                    Dim Valore As Double
                    Valore = DataGridCPO.Rows(PosDgvCPO1).Cells("importoprelievi").Value
                    Dim Descrizione As String
                    Descrizione = DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value
                    If Not IsNt(Valore) And Not LCase(Descrizione) Like "euro" Then
                        TextBox1CPO.Text = CambioUIC(Descrizione, Valore, DataFine.Text)
                    End If
            End Select
        End If
        If KeyCode = Keys.F10 And Shift = 0 Then
            Dim Colonna As String
            Colonna = DataGridCPO.Columns(IndiceColonna).Name
            Select Case lCase(Colonna)
                Case "eurodepositi"
                    Dim Valore As Double
                    Valore = DataGridCPO.Rows(PosDgvCPO1).Cells("Importodepositi").Value
                    Dim Descrizione As String
                    Descrizione = DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value
                    If Not IsNt(Valore) And Not LCase(Descrizione) Like "euro" Then
                        TextBox1CPO.Text = Cambio(Descrizione, Valore, DataFine.Text)
                    End If
                Case "europrelievi"
                    Dim Valore As Double
                    Dim Descrizione As String
                    Valore = DataGridCPO.Rows(PosDgvCPO1).Cells("importoprelievi").Value
                    Descrizione = DataGridCPO.Rows(PosDgvCPO1).Cells("descrizione").Value
                    If Not IsNt(Valore) And Not LCase(Descrizione) Like "euro" Then
                        TextBox1CPO.Text = Cambio(Descrizione, Valore, DataFine.Text)
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the old description at once.
    ''' </summary>
    Private Sub DescrizioneCPO_Enter(eventSender As Object, eventArgs As EventArgs) Handles DescrizioneCPO.Enter
        With DescrizioneCPO
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab moves the focus to ButCPO10; any error from Focus is ignored.
    ''' </summary>
    Private Sub DescrizioneCPO_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DescrizioneCPO.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            ButCPO10.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the work table from the ledger for the selected project, optional site and the
    ''' period up to DataFine, then shows the net euro balance in BalanceCPO.
    ''' </summary>
    Private Sub CaricaChiusureCPONEW()

        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(DataFine.text) Then Exit Sub
        On Error Resume Next
        Cursor = Cursors.WaitCursor

        ' DateSerial keeps only the day, so the upper bound of the period carries no time part.
        Dim DataFinale As Date = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
        Cursor = Cursors.AppStarting

        ' All previous rows are deleted first, so ticks and edits from an earlier load are lost.
        sql = "Delete from " & NomeTabellaCPO
        cn.Execute(sql)
        ' Each signed currency sum is stored in ImportoDepositi, the euro sum in EuroDepositi and
        ' the DValuta sum in DValuta, with the opposite columns set to 0. Spunta is 0, so no row
        ' starts ticked.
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


        Val_Data = DateSerial(Year(DataFinale), Month(DataFinale), Day(DataFinale))

        ' BETWEEN includes both ends, so transactions dated on Id_DataEsercizio and on DataFinale
        ' are both counted.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(DataFinale)

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto

        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "       and idsedecompetenza=" & C_Sede

        End If

        sql = sql & vbCrLf & " and "
        ' Accounts whose mastro is 2, 3 or above 4 are included; mastro 1 and 4 are excluded.
        sql = sql & vbCrLf & " ( conti.idmastro between 2 and 3 "
        'CONSIDERARE ANCHE I CONTI DEI MMASTRI PREFINANZIAMENTI O SCORTE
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
        ' Groups with a zero euro sum are dropped even when their currency sum is not zero.
        sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"

        cn.Execute(sql)

        ProgressBar1.Visible = False
        ' Contacts left null by the grouped insert are set to 0.
        sql = "update  " & NomeTabellaCPO & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' Rows with all four amounts at zero are removed.
        sql = "delete from " & NomeTabellaCPO & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        ' The order matters: the negated deposit is copied into the withdrawal column before the
        ' deposit is zeroed, otherwise the value would be lost. A sum of -150 becomes
        ' ImportoPrelievi 150 and ImportoDepositi 0, while +150 stays as a deposit. The euro and
        ' DValuta/AValuta pairs below follow the same two steps.
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " ImportoPrelievi =importodepositi *-1 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " importodepositi =0 "
        sql = sql & vbCrLf & " WHERE importodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " Europrelievi =eurodepositi *-1 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " eurodepositi =0 "
        sql = sql & vbCrLf & " WHERE eurodepositi < 0 "
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " AValuta =DValuta *-1 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaCPO & "  SET"
        sql = sql & vbCrLf & " DValuta =0 "
        sql = sql & vbCrLf & " WHERE DValuta < 0 "
        cn.Execute(sql)

        ' All four totals are cleared first; only BalanceCPO is refilled below.
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        BalanceCPO.Text = FormatNumber(0, 2)

        With rrcd1

            ' BalanceCPO is total euro deposits minus total euro withdrawals, for example 1,200.00
            ' and 950.00 give 250.00. Adding 0 to the text turns it back into a number before the
            ' subtraction, and a null total leaves the earlier value in place.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("dare").value) Then
                    BalanceCPO.Text = FormatNumber(.Fields("dare").value, 2)
                End If
                If Not IsNt(.Fields("avere").value) Then
                    BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - .Fields("avere").value, 2)
                End If
            End If
            .Close()
        End With

        Cursor = Cursors.Default

        RidimensionaCPO()

    End Sub


End Class
